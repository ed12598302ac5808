/*
 * Stores the inputs of an indexing move (move displacement, move time, dwell time, skew factor and
 * velocity factor) as Parameter objects in a hashtable keyed by the string constants, and derives
 * a trapezoidal velocity profile from them. The expected order of calls is: construct, set the
 * profile type, set inputs through setMotionParam, then call ComputeProfile. ComputeProfile
 * optionally runs the validator's before and after checks around computeIndexing. computeIndexing
 * works in SI units and converts each result back into that parameter's own unit.
 * resolveintosegments then turns the results into up to four numbered segments added to the base
 * profile.
 */
namespace sellaro.motionprofile
{
	using System;
	using sellaro.sizing;
	using sellaro.units;
	using sellaro.exception;
	using System.Collections;

	/// <summary>
	/// The hashtable is the single store of parameter values and units; every getter and setter
	/// below reads or writes a Parameter object in it.
	/// </summary>
	public class IndexingProfile : MotionProfile, DBPersistent
	{		
		#region constants [CONSTANTS]
		/// <summary>
		/// These strings are both the public names callers pass to setMotionParam and
		/// getMotionParam and the hashtable keys; only the ones recognised by parameterType can go
		/// through those two methods.
		/// </summary>
		public const string MOVE_TIME = "MOVE_TIME";
		public const string MOVE_DISPLACEMENT = "MOVE_DISPLACEMENT";
		public const string DWELL_TIME = "DWELL_TIME";
		public const string SKEW_FACTOR = "SKEW_FACTOR";
		public const string VELOCITY_FACTOR = "VELOCITY_FACTOR";
		public const string MAXIMUM_VELOCITY = "MAXIMUM_VELOCITY";
		public const string ACCELERATION = "ACCELERATION";
		public const string DECELERATION = "DECELERATION";
		public const string ACCELERATION_DISPLACEMENT = "ACCELERATION_DISPLACEMENT";
		public const string DECELERATION_DISPLACEMENT = "DECELERATION_DISPLACEMENT";
		public const string CONSTANT_DISPLACEMENT = "CONSTANT_DISPLACEMENT";
		public const string ACCELERATION_TIME = "ACCELERATION_TIME";
		public const string DECELERATION_TIME = "DECELERATION_TIME";
		public const string CONSTANT_TIME = "CONSTANT_TIME";
		public const string SKEW_FACTOR_LOWER = "SKEW_FACTOR_LOWER";
		public const string VELOCITY_FACTOR_LOWER = "VELOCITY_FACTOR_LOWER";
		public const string SKEW_FACTOR_UPPER = "SKEW_FACTOR_UPPER";
		public const string VELOCITY_FACTOR_UPPER = "VELOCITY_FACTOR_UPPER";
		public const string CURVE_TYPE = "CURVE_TYPE";
		public const string CURVE_LINEAR = "CURVE_LINEAR";
		public const string CURVE_S_FULL = "CURVE_S_FULL";
		public const string CURVE_S_5_8 = "CURVE_S_5_8";
		public const string CURVE_S_1_4 = "CURVE_S_1_4";
		public const string SHORTCUT_TYPE = "SHORTCUT_TYPE";
		public const string NAME = "NAME";
		public const string JERK_PERCENTAGE = "JERK_PERCENTAGE";
		public const string MSTHRUST = "MSTHRUST";
		public const string MSPAYLOAD = "MSPAYLOAD";
		public const string GROUP_ID = "GROUP_ID";
		public const string CURVE_ID = "CURVE_ID";
		#endregion //end of constants [CONSTANTS]

		#region declarations and initialization [DECLARATIONS]
		/// <summary>
		/// Stays null unless assigned through the IndexingProfileValidator property; while null,
		/// ComputeProfile skips the before and after checks.
		/// </summary>
		internal IndexingProfileValidator m_objIndexingProfileValidator;
		/// <summary>
		/// Holds 11 entries after construction; computeIndexing adds the nine derived parameters
		/// (velocity, accelerations, times, displacements) the first time it runs, giving 20.
		/// </summary>
		protected internal Hashtable m_objHashTable;
		internal UnitEntity m_objEntity;

		/// <summary>
		/// Rolling log of the last six inputs set through setMotionParam, each stored as a
		/// two-letter code plus a comma, so it is at most 18 characters.
		/// </summary>
		protected internal string m_strParamEntered="";
		/// <summary>
		/// The skew and velocity bounds define the input ranges that computeIndexing rescales, to
		/// 0..1 for skew and 1..2 for velocity; each pair must differ or the rescaling divides by
		/// zero.
		/// </summary>
		protected internal float m_fltSkewUpper;
		protected internal float m_fltSkewLower;
		protected internal float m_fltVelocityUpper;
		protected internal float m_fltVelocityLower;
		#endregion //end of declarations and initialization [DECLARATIONS]

		#region constructors and destructors [CONSTRUCTION / DESTRUCTION]
		/// <summary>
		/// Default bounds give skew 0..1 and velocity 1..2, so the default inputs of 0.5 and 1.5
		/// are used unchanged after rescaling.
		/// </summary>
		public IndexingProfile():base()
		{
			m_fltSkewUpper = 1.0f;
			m_fltSkewLower = 0;
			m_fltVelocityUpper = 2.0f;
			m_fltVelocityLower = 1.0f;
			m_objIndexingProfileValidator = null;

			// A load factor of 1 lets the table fill to its capacity of 20, which equals the full
			// parameter count after a compute, before it grows.
			m_objHashTable = new Hashtable(20, (float)1);
			// Please setParameter() and Validate
			initialize();
		}

		/// <summary>
		/// Takes caller-chosen bounds for the skew and velocity factors; the validator is left at
		/// its field default of null, as in the other constructor.
		/// </summary>
		public IndexingProfile(float fltSkewUpper, float fltSkewLower, float fltVelocityUpper, float fltVelocityLower)
		{
			m_fltSkewUpper = fltSkewUpper;
			m_fltSkewLower = fltSkewLower;
			m_fltVelocityUpper = fltVelocityUpper;
			m_fltVelocityLower = fltVelocityLower;

			m_objHashTable = new Hashtable(19, (float)1);
			// Please setParameter() and Validate
			initialize();
		}
		#endregion //end of constructors and destructors [CONSTRUCTION / DESTRUCTION]

		#region public functions [PUBLIC]
		/// <summary>
		/// Parameters are checked against the minimum,maximum and default values. Dependent values are computed and validated against the corresponding low and high values.
		/// </summary>
		public virtual void ComputeProfile()
		{
			// With a validator present, a false result from either check stops the compute with a
			// DataException that carries the validator's LastMessage.
			if (IndexingProfileValidator != null)
			{
				// The before check sees the inputs only; if it fails, computeIndexing does not run
				// and the stored derived values stay as they were.
				if (IndexingProfileValidator.beforeCalculateIndexing(this))
				{
					computeIndexing();
				}
				else
				{
					// Throw Exception
					throw new DataException(IndexingProfileValidator.LastMessage);
				}

				// The after check runs on the freshly derived values, so it can reject a profile
				// whose velocity, times or displacements fall outside their limits.
				if(!IndexingProfileValidator.afterCalculateIndexing(this))
				{
					// Throw Exception
					throw new DataException(IndexingProfileValidator.LastMessage);
				}
			}
			else
			{
				computeIndexing();
			}

			// Segments are built on every successful compute, including when no validator is set,
			// so the segment list always reflects the latest derived values.
			resolveintosegments();
		}

		/// <summary>
		/// Maps the input constants used in the class to their corresponding keys used for the parameters and sets the parameters to the given values
		/// </summary>
		/// <param name="strMotionParamConst"></param>
		/// <param name="fltMotionParam"></param>
		public virtual void setMotionParam(string strMotionParamConst, float fltMotionParam)
		{			
			// Only the five inputs (codes 8 to 12) and the four bound fields (22 to 25) are
			// settable; derived values (13 to 21) and unknown names, which map to 0, all land in
			// the default branch and throw.
			switch(parameterType(strMotionParamConst))
			{
				case 8 :
						setValue(MOVE_TIME, fltMotionParam);
						// Once the log holds six entries (18 characters), the new code is appended
						// and the oldest three characters dropped; e.g. "MT,MD,DW,SF,VF,MT," plus
						// "MD," becomes "MD,DW,SF,VF,MT,MD,". If setValue throws, the log is left
						// unchanged.
						if(m_strParamEntered.Length == 18)
						{
							this.m_strParamEntered+="MT,";
							m_strParamEntered=m_strParamEntered.Substring(3);
						}
						else
							this.m_strParamEntered+="MT,";
					break;
				case 9 : 
						setValue(MOVE_DISPLACEMENT, fltMotionParam);
						if(m_strParamEntered.Length == 18)
						{
							m_strParamEntered+="MD,";
							m_strParamEntered=m_strParamEntered.Substring(3);
						}
						else
							m_strParamEntered+="MD,";
					break;
				case 10 : 
						setValue(DWELL_TIME, fltMotionParam);
						if(m_strParamEntered.Length == 18)
						{
							m_strParamEntered+="DW,";
							m_strParamEntered=m_strParamEntered.Substring(3);
						}
						else
							m_strParamEntered+="DW,";
					break;
				case 11 : 
						setValue(SKEW_FACTOR, fltMotionParam);
						if(m_strParamEntered.Length == 18)
						{
							m_strParamEntered+="SF,";
							m_strParamEntered=m_strParamEntered.Substring(3);
						}
						else
							m_strParamEntered+="SF,";
					break;
				case 12 : 
						setValue(VELOCITY_FACTOR, fltMotionParam);
						if(m_strParamEntered.Length == 18)
						{
							m_strParamEntered+="VF,";
							m_strParamEntered=m_strParamEntered.Substring(3);
						}
						else
							m_strParamEntered+="VF,";
					break;
				// The bounds are plain fields, not hashtable entries, so they carry no unit and do
				// not appear in the log; a new bound takes effect at the next ComputeProfile.
				case 22 : m_fltSkewLower = fltMotionParam;
					break;
				case 23 : m_fltVelocityLower = fltMotionParam;
					break;
				case 24 : m_fltSkewUpper = fltMotionParam;
					break;
				case 25 : m_fltVelocityUpper = fltMotionParam;
					break;
				default :
					throw new DataException("Invalid Indexing Input Parameter.");
			}
		}
		
		/// <summary>
		/// Maps the input constants used in the class to their corresponding keys used for the parameters and returns the value for the given key
		/// </summary>
		/// <param name="strMotionParamConst"></param>
		/// <returns></returns>
		public virtual float getMotionParam(string strMotionParamConst)
		{
			// Derived values (13 to 21) exist in the hashtable only after computeIndexing has
			// added them, so reading one before the first ComputeProfile makes getValue throw a
			// CollectionException.
			switch (parameterType(strMotionParamConst))
			{
				case 8 : return getValue(MOVE_TIME);
				case 9 : return getValue(MOVE_DISPLACEMENT);
				case 10 : return getValue(DWELL_TIME);
				case 11 : return getValue(SKEW_FACTOR);
				case 12 : return getValue(VELOCITY_FACTOR);
				case 13 : return getValue(MAXIMUM_VELOCITY);
				case 14 : return getValue(ACCELERATION);
				case 15 : return getValue(DECELERATION);
				case 16 : return getValue(ACCELERATION_DISPLACEMENT);
				case 17 : return getValue(DECELERATION_DISPLACEMENT);
				case 18 : return getValue(CONSTANT_DISPLACEMENT);
				case 19 : return getValue(ACCELERATION_TIME);
				case 20 : return getValue(DECELERATION_TIME);
				case 21 : return getValue(CONSTANT_TIME);
				case 22 : return m_fltSkewLower;
				case 23 : return m_fltVelocityLower;
				case 24 : return m_fltSkewUpper;
				case 25 : return m_fltVelocityUpper;
				default : throw new DataException("The Constant entered is not a valid one.");
			}
		}

		/// <summary>
		/// Sets the unit for the parameters. For settable parameters only.
		/// </summary>
		/// <param name="intUnitID"></param>
		/// <param name="strMotionParamConst"></param>
		public override void setUnit(int intUnitID, string strMotionParamConst)
		{
			// Units can be changed for the three dimensional inputs and for all derived values,
			// but not for the skew or velocity factors or their bounds. A derived value is only in
			// the table after the first compute, so setting its unit earlier makes setUnitID
			// throw.
			switch (parameterType(strMotionParamConst))
			{
				case 8 :  setUnitID(MOVE_TIME , intUnitID);
					break;
				case 9 :  setUnitID(MOVE_DISPLACEMENT , intUnitID);
					break;
				case 10 :  setUnitID(DWELL_TIME , intUnitID);
					break;
				case 13 : setUnitID(MAXIMUM_VELOCITY, intUnitID);
					break;
				case 14 : setUnitID(ACCELERATION, intUnitID);
					break;
				case 15 : setUnitID(DECELERATION, intUnitID);
					break;
				case 16 : setUnitID(ACCELERATION_DISPLACEMENT, intUnitID);
					break;
				case 17 : setUnitID(DECELERATION_DISPLACEMENT, intUnitID);
					break;
				case 18 : setUnitID(CONSTANT_DISPLACEMENT, intUnitID);
					break;
				case 19 : setUnitID(ACCELERATION_TIME, intUnitID);
					break;
				case 20 : setUnitID(DECELERATION_TIME, intUnitID);
					break;
				case 21 : setUnitID(CONSTANT_TIME, intUnitID);
					break;
				default :  throw new DataException("Invalid Parameter");
			}
		}

		/// <summary>
		/// Unloads the user defined classes defined in this object.
		/// </summary>
		public override void unLoad()
		{
			// Clears the field directly, because the IndexingProfileValidator property setter
			// rejects null.
			m_objIndexingProfileValidator = null;
		}
		#endregion // end of public functions [PUBLIC]
		
		#region internal functions [INTERNAL]
		/// <summary>
		/// This method returns the corresponding key of the parameter in the parameter list given the constant.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		protected internal virtual int parameterType(string param)
		{
			// Zero is the "not found" result; no caller in this class has a case for 0, so
			// unrecognised names fall through to each switch's default.
			int intType = 0;
			if(param == MOVE_TIME)
			{ intType = 8; }
			else if(param == MOVE_DISPLACEMENT)
			{ intType = 9; }
			else if(param == DWELL_TIME)
			{ intType = 10; }
			else if(param == SKEW_FACTOR)
			{ intType = 11; }
			else if(param == VELOCITY_FACTOR)
			{ intType = 12; }
			else if(param == MAXIMUM_VELOCITY)
			{ intType = 13; }
			else if(param == ACCELERATION)
			{ intType = 14; }
			else if(param == DECELERATION)
			{ intType = 15; }
			else if(param == ACCELERATION_DISPLACEMENT)
			{ intType = 16; }
			else if(param == DECELERATION_DISPLACEMENT)
			{ intType = 17; }
			else if(param == CONSTANT_DISPLACEMENT)
			{ intType = 18; }
			else if(param == ACCELERATION_TIME)
			{ intType = 19; }
			else if(param == DECELERATION_TIME)
			{ intType = 20; }
			else if(param == CONSTANT_TIME)
			{ intType = 21; }
			else if(param == SKEW_FACTOR_LOWER)
			{ intType = 22; }
			else if(param == VELOCITY_FACTOR_LOWER)
			{ intType = 23; }
			else if(param == SKEW_FACTOR_UPPER)
			{ intType = 24; }
			else if(param == VELOCITY_FACTOR_UPPER)
			{ intType = 25; }
			
			// Comparison uses string equality, so any string with the same characters as a
			// constant matches, not only the constant itself.
			return intType;
		}
		#endregion //end of internal functions [INTERNAL]
		
		#region protected functions [PROTECTED]
		/// <summary>
		/// Builds the segments in order (acceleration, optional constant velocity, deceleration,
		/// optional dwell) and numbers them 1 upward without gaps. The segment class, linear or
		/// rotary, follows the shared profile type, and each segment takes this profile's unit IDs,
		/// curve type and jerk percentage.
		/// </summary>
		public virtual void resolveintosegments()
		{
			m_objEntity = new UnitEntity();
			MotionSegment objSegment = null;  
			// Index counter shared by all stages; with the default Main inputs it reaches 4, and
			// it stops at 2 when both constant time and dwell time are zero.
			int i = 0;			
	
			// Stage 1
			if (MotionProfile.m_strProfileType.Equals(LINEARPROFILE)) 
			{ objSegment = (new LinearSegment()); }
			else 
			{ objSegment = (new RotarySegment()); }		
			// Units are set before values so each segment stores its numbers in the same units as
			// the source parameters here.
			objSegment.setUnit (getUnitID(ACCELERATION), ACCELERATION);
			objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"INITIAL_VELOCITY");
			objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"FINAL_VELOCITY");
			objSegment.setUnit (getUnitID(ACCELERATION_TIME), "TIME");
			objSegment.setUnit (getUnitID(ACCELERATION_DISPLACEMENT), "DISPLACEMENT");
				objSegment.CurveType=CurveType;
			// Stage 1 ramps from rest to the maximum velocity over the acceleration time and
			// displacement.
			i = i+1;
			objSegment.setMotionParam (ACCELERATION,(this.getValue(ACCELERATION)), i);
			objSegment.setMotionParam ("INITIAL_VELOCITY", 0, i);
			objSegment.setMotionParam ("FINAL_VELOCITY", this.getValue(MAXIMUM_VELOCITY), i);
			objSegment.setMotionParam ("TIME",this.getValue(ACCELERATION_TIME), i);
			objSegment.setMotionParam ("DISPLACEMENT", this.getValue(ACCELERATION_DISPLACEMENT), i);
			objSegment.setMotionParam (JERK_PERCENTAGE, this.getValue(JERK_PERCENTAGE), i);

			// The stored segment object is not reused: objSegment is pointed at a new instance
			// before each later stage.
			base.addSegment (objSegment,i);
	
			// Stage - 2
			if ( this.getValue(CONSTANT_TIME) != 0.0) 
			{
				// Stage 2 exists only when the derived constant time is non-zero; with velocity
				// factor 2 (upper bound input) constant time is 2/2-1 = 0 and this stage is
				// skipped.
				if (MotionProfile.m_strProfileType.Equals(LINEARPROFILE)) 
				{ objSegment = (new LinearSegment()); }
				else  
				{ objSegment = (new RotarySegment()); }
				objSegment.setUnit (getUnitID(ACCELERATION), ACCELERATION);
				objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"INITIAL_VELOCITY");
				objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"FINAL_VELOCITY");
				objSegment.setUnit (getUnitID(CONSTANT_TIME), "TIME");
				objSegment.setUnit (getUnitID(CONSTANT_DISPLACEMENT), "DISPLACEMENT");
					objSegment.CurveType=CurveType;
				i = i+1;
				// Cruise segment: zero acceleration with initial and final velocity both at the
				// maximum velocity.
				objSegment.setMotionParam (ACCELERATION, 0, i);
				objSegment.setMotionParam ("INITIAL_VELOCITY",this.getValue(MAXIMUM_VELOCITY) , i);
				objSegment.setMotionParam ("FINAL_VELOCITY", this.getValue(MAXIMUM_VELOCITY), i);
				objSegment.setMotionParam ("TIME", this.getValue(CONSTANT_TIME), i);
				objSegment.setMotionParam ("DISPLACEMENT", this.getValue(CONSTANT_DISPLACEMENT), i);
				objSegment.setMotionParam (JERK_PERCENTAGE, this.getValue(JERK_PERCENTAGE), i);

				base.addSegment (objSegment,i);
			}	
	
			// Stage 3
			if (MotionProfile.m_strProfileType.Equals(LINEARPROFILE)) 
			{ objSegment = (new LinearSegment()); }
			else  
			{ objSegment = (new RotarySegment()); }
			// The deceleration value and its unit are written into the segment's ACCELERATION
			// slot; the segment uses one acceleration field for both ramps.
			objSegment.setUnit (getUnitID(DECELERATION), ACCELERATION);
			objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"INITIAL_VELOCITY");
			objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"FINAL_VELOCITY");
			objSegment.setUnit (getUnitID(DECELERATION_TIME), "TIME");
			objSegment.setUnit (getUnitID(DECELERATION_DISPLACEMENT), "DISPLACEMENT");
				objSegment.CurveType=CurveType;
			i = i+1;
			// Stage 3 ramps from the maximum velocity down to 0; the deceleration computed in
			// computeIndexing is positive, the direction being given by the velocities.
			objSegment.setMotionParam (ACCELERATION, this.getValue(DECELERATION), i);
			objSegment.setMotionParam ("INITIAL_VELOCITY", this.getValue(MAXIMUM_VELOCITY), i);
			objSegment.setMotionParam ("FINAL_VELOCITY", 0, i);
			objSegment.setMotionParam ("TIME", this.getValue(DECELERATION_TIME), i);
			objSegment.setMotionParam ("DISPLACEMENT", this.getValue(DECELERATION_DISPLACEMENT), i);
			objSegment.setMotionParam (JERK_PERCENTAGE, this.getValue(JERK_PERCENTAGE), i);
			
			base.addSegment (objSegment,i);
	
			// Stage 4
			if ( this.getValue(DWELL_TIME) != 0.0) 
			{
				// Stage 4 is added only for a non-zero dwell time; it is a standstill with zero
				// acceleration, velocity and displacement.
				if (MotionProfile.m_strProfileType.Equals(LINEARPROFILE)) 
				{ objSegment = (new LinearSegment()); }
				else  
				{ objSegment = (new RotarySegment()); }
				objSegment.setUnit (getUnitID(DECELERATION), ACCELERATION);
				objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"INITIAL_VELOCITY");
				objSegment.setUnit (getUnitID(MAXIMUM_VELOCITY),"FINAL_VELOCITY");
				objSegment.setUnit (getUnitID(DWELL_TIME), "TIME");
				objSegment.setUnit (getUnitID(CONSTANT_DISPLACEMENT), "DISPLACEMENT");
					objSegment.CurveType=CurveType;
				i = i+1;	
				// Only TIME and the jerk percentage carry values here; the units come from the
				// deceleration, velocity and constant-displacement parameters although their
				// values are zero.
				objSegment.setMotionParam (ACCELERATION, 0, i);
				objSegment.setMotionParam  ("INITIAL_VELOCITY", 0, i);
				objSegment.setMotionParam ("FINAL_VELOCITY", 0, i);
				objSegment.setMotionParam ("TIME", this.getValue(DWELL_TIME), i);
				objSegment.setMotionParam ("DISPLACEMENT", 0, i);
				objSegment.setMotionParam (JERK_PERCENTAGE, this.getValue(JERK_PERCENTAGE), i);

				base.addSegment (objSegment,i);
			}
		}
		#endregion //end of protected functions [PROTECTED]

		#region private functions [PRIVATE]
		/// <summary>
		/// Calculates the Profile
		/// </summary>
		private void computeIndexing()
		{
			// Internal parameters used for calculations
			Parameter objMaxVelocity = new Parameter(MAXIMUM_VELOCITY, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(3), 3, false);
			// These nine templates start at 0 and are stored only when the key is absent, so after
			// the first compute a later compute keeps the existing Parameter objects and any units
			// set through setUnit.
			Parameter objAcceleration = new Parameter(ACCELERATION, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(5), 5, false);
			Parameter objAccTime = new Parameter(ACCELERATION_TIME, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(7), 7, false);
			Parameter objDeceleration = new Parameter(DECELERATION, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(5), 5, false);
			Parameter objDecTime = new Parameter(DECELERATION_TIME, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(7), 7, false);
			Parameter objAccDisplacement = new Parameter(ACCELERATION_DISPLACEMENT, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter objDecDisplacement = new Parameter(DECELERATION_DISPLACEMENT, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter objConstDisplacement = new Parameter(CONSTANT_DISPLACEMENT, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter objConstTime = new Parameter(CONSTANT_TIME, 2, "", (float)0.0, UnitSelection.getDefaultUnitID(7), 7, false);
  
			// Set the dependent parameters with intial values so that all unit converions are applicable for them also
			if (getParameter(MAXIMUM_VELOCITY) == null) setParameter(MAXIMUM_VELOCITY, objMaxVelocity);
			// The derived parameters must exist before the setValue calls below, because setValue
			// throws for a missing key.
			if (getParameter(ACCELERATION) == null) setParameter(ACCELERATION, objAcceleration);
			if (getParameter(ACCELERATION_TIME) == null) setParameter(ACCELERATION_TIME, objAccTime);
			if (getParameter(DECELERATION) == null) setParameter(DECELERATION, objDeceleration);
			if (getParameter(DECELERATION_TIME) == null) setParameter(DECELERATION_TIME, objDecTime);
			if (getParameter(ACCELERATION_DISPLACEMENT) == null) setParameter(ACCELERATION_DISPLACEMENT, objAccDisplacement);
			if (getParameter(DECELERATION_DISPLACEMENT) == null) setParameter(DECELERATION_DISPLACEMENT, objDecDisplacement);
			if (getParameter(CONSTANT_DISPLACEMENT) == null) setParameter(CONSTANT_DISPLACEMENT, objConstDisplacement);
			if (getParameter(CONSTANT_TIME) == null) setParameter(CONSTANT_TIME, objConstTime);
			
			//Fix the Unit Entities for the parameters as their units are dependent on the profile type.	
			if (MotionProfile.m_strProfileType.Equals(ROTARYPROFILE)) 
			{
				//Position
				getParameter(MOVE_DISPLACEMENT).UnitEntityID = 2;
				//Acceleration
				getParameter(ACCELERATION).UnitEntityID = 6;
				//Maximun Velocity.
				getParameter(MAXIMUM_VELOCITY).UnitEntityID = 4;

				//Accleration Displacement
				getParameter(ACCELERATION_DISPLACEMENT).UnitEntityID = 2;
				//Deceleration Displacement
				getParameter(DECELERATION_DISPLACEMENT).UnitEntityID = 2;
				//Deceleration
				getParameter(DECELERATION).UnitEntityID = 6;
				//Constant Displacement
				getParameter(CONSTANT_DISPLACEMENT).UnitEntityID = 2;
			}
			//This should never happen.
			else if(MotionProfile.m_strProfileType.Equals(""))
			{
				// Reached only for an empty profile type; any other type that is not rotary keeps
				// the unit entity IDs given at construction.
				throw new DataException("First set the profile type prior to Computing the profile.");
			}
      
			// Temporary holding each result in SI before it is converted back into the target
			// parameter's unit.
			float fltTemp = (float)0.0;
			float fltBaseValue = (float)0.0;

			// Convert Velocity Factor 
			fltTemp = (float)(((getValue(VELOCITY_FACTOR) - m_fltVelocityLower) / 
				(m_fltVelocityUpper - m_fltVelocityLower)) + 1);
				// Rescales the input so the lower bound maps to 1 and the upper to 2; with
				// defaults, (1.5 - 1) / (2 - 1) + 1 = 1.5. The result is then passed through
				// VELOCITY_FACTOR's own unit conversion.
				float fltVelocityFactor = fromSIValue(VELOCITY_FACTOR, fltTemp);
      
			//Convert Skew Factor
			fltTemp = (float)((getValue(SKEW_FACTOR) - m_fltSkewLower) / 
				(m_fltSkewUpper - m_fltSkewLower));
				// Rescales skew so the lower bound maps to 0 and the upper to 1; with defaults,
				// (0.5 - 0) / (1 - 0) = 0.5 splits ramp time equally between acceleration and
				// deceleration.
				float fltSkewFactor = fromSIValue(SKEW_FACTOR, fltTemp);
      
			//Compute  Vel
			fltBaseValue = (getSIValue(MOVE_DISPLACEMENT) / getSIValue(MOVE_TIME)) * fltVelocityFactor;
			// Peak velocity is average velocity times the factor; with move displacement 1 and
			// move time 1 in SI and factor 1.5, it is 1.5.
			setValue(MAXIMUM_VELOCITY, fromSIValue(MAXIMUM_VELOCITY, fltBaseValue));

			//Compute Constant Time
			fltBaseValue = (getSIValue(MOVE_TIME)) * ((2f / fltVelocityFactor)-1);
			// Cruise time is move time × (2/factor − 1); for factor 1.5, 1 × (1.333 − 1) = 0.333.
			// It falls from the full move time at factor 1 to 0 at factor 2.
			setValue(CONSTANT_TIME, fromSIValue(CONSTANT_TIME, fltBaseValue));
      
			// Compute Acc Time
			fltBaseValue = 2f * (getSIValue(MOVE_TIME)) * (1f-(1f/fltVelocityFactor)) 
				* fltSkewFactor;
			// Total ramp time 2 × move time × (1 − 1/factor), shared by skew; for factor 1.5 and
			// skew 0.5, 2 × 1 × 0.333 × 0.5 = 0.333. Acceleration, cruise and deceleration times
			// together equal the move time.
			setValue(ACCELERATION_TIME, fromSIValue(ACCELERATION_TIME, fltBaseValue));
  
			// Compute Dec Time
			fltBaseValue = 2f * (getSIValue(MOVE_TIME)) * (1f - (1f/fltVelocityFactor)) 
				*	(1f - fltSkewFactor);
			// The complementary share of the ramp time, (1 − skew); with skew 0.5 it equals the
			// acceleration time, 0.333.
			setValue(DECELERATION_TIME, fromSIValue(DECELERATION_TIME, fltBaseValue));

			//Compute Acceleration
			fltBaseValue = getSIValue(MAXIMUM_VELOCITY) / getSIValue(ACCELERATION_TIME);
			// These steps read back values stored just above, so their order matters: velocity and
			// times must be set first. Example: 1.5 / 0.333 = 4.5.
			setValue(ACCELERATION, fromSIValue(ACCELERATION, fltBaseValue));

			//Compute Deceleration
			fltBaseValue = getSIValue(MAXIMUM_VELOCITY) / getSIValue(DECELERATION_TIME);
			// Same form as the acceleration; with the example numbers, 1.5 / 0.333 = 4.5.
			setValue(DECELERATION, fromSIValue(DECELERATION, fltBaseValue));

			//Compute Acceleration Displacement
			fltBaseValue = 0.5f * getSIValue(ACCELERATION) * getSIValue(ACCELERATION_TIME) 
				* getSIValue(ACCELERATION_TIME);
			// Distance under the acceleration ramp, ½ × a × t²; 0.5 × 4.5 × 0.111 = 0.25.
			setValue(ACCELERATION_DISPLACEMENT, fromSIValue(ACCELERATION_DISPLACEMENT, fltBaseValue));

			// Compute Deceleration Displacement
			fltBaseValue = getSIValue(MAXIMUM_VELOCITY) * getSIValue(MAXIMUM_VELOCITY) / 
				(2 * getSIValue(DECELERATION));
			// Distance under the deceleration ramp, from v² / (2 × d); 2.25 / 9 = 0.25. This
			// equals ½ × v × t, matching the acceleration formula.
			setValue(DECELERATION_DISPLACEMENT, fromSIValue(DECELERATION_DISPLACEMENT, fltBaseValue));

			//Compute Constant Displacement
			fltBaseValue = getSIValue(MAXIMUM_VELOCITY) * getSIValue(CONSTANT_TIME);
			// Cruise distance; 1.5 × 0.333 = 0.5, so 0.25 + 0.5 + 0.25 gives back the move
			// displacement of 1.
			setValue(CONSTANT_DISPLACEMENT, fromSIValue(CONSTANT_DISPLACEMENT, fltBaseValue));    
      
			// Clear the temp values
			objMaxVelocity = null;
			// Only the local references are cleared; templates that were stored by setParameter
			// stay in the hashtable.
			objAcceleration = null;
			objAccTime = null;
			objDeceleration = null;
			objDecTime = null;
			objAccDisplacement = null;
			objDecDisplacement = null;
			objConstDisplacement = null;
			objConstTime = null;
		}
		
		/// <summary>
		/// Contains the Parameters and their default values for this profile
		/// </summary>
		private void initialize()
		{
			// MOVE_DISPLACEMENT
			Parameter objMoveDisplacement = new Parameter(MOVE_DISPLACEMENT, 2, "", (float)0.0, 
				UnitSelection.getDefaultUnitID(1), 1, true);
        
			// MOVE_TIME
			Parameter objMoveTime = new Parameter(MOVE_TIME, 2, "", (float)0.0,
				UnitSelection.getDefaultUnitID(7), 7, true);
      
			// DWELL_TIME
			Parameter objDwellTime = new Parameter(DWELL_TIME, 2, "", (float)0.0, 
				UnitSelection.getDefaultUnitID(7), 7, true);
      
			// SKEW_FACTOR
			Parameter objSkewFactor = new Parameter(SKEW_FACTOR, 2, "", (float)0.5, 
				UnitSelection.getDefaultUnitID(999), 999, true);
      
			// VELOCITY_FACTOR
			Parameter objVelocityFactor = new Parameter(VELOCITY_FACTOR, 2, "", (float)1.5, 
				UnitSelection.getDefaultUnitID(999), 999, true);
      
			//SHORTCUT_TYPE
			Parameter objShortType = new Parameter(SHORTCUT_TYPE, 1, "");
        
			// CURVE_TYPE
			Parameter objCurveType = new Parameter(CURVE_TYPE, 1, "");
      
			// GROUP_ID
			Parameter objGroupID = new Parameter(GROUP_ID, 2, "", (float)1.0, 
				UnitSelection.getDefaultUnitID(999), 999, false);
      
			// CURVE_ID
			Parameter objCurveID = new Parameter(CURVE_ID, 2, "", (float)1.0, 
				UnitSelection.getDefaultUnitID(999), 999, false);
      
			//JERK_PERCENTAGE_ID
			Parameter objJerkPercent = new Parameter(JERK_PERCENTAGE, 2, "", (float)0.0, 
				UnitSelection.getDefaultUnitID(999), 999, false);

			// NAME
			Parameter objName = new Parameter(NAME, 1, "");
      
			// Only these eleven parameters exist before a compute; values read through getValue
			// for other keys throw until computeIndexing adds them.
			setParameter(MOVE_DISPLACEMENT, objMoveDisplacement);
			setParameter(MOVE_TIME, objMoveTime);
			setParameter(DWELL_TIME, objDwellTime);
			setParameter(SKEW_FACTOR, objSkewFactor);
			setParameter(VELOCITY_FACTOR, objVelocityFactor);
			setParameter(SHORTCUT_TYPE, objShortType);
			setParameter(CURVE_TYPE, objCurveType);
			setParameter(GROUP_ID, objGroupID);
			setParameter(CURVE_ID, objCurveID);
			setParameter(JERK_PERCENTAGE, objJerkPercent);
			setParameter(NAME, objName);
    
			// The table keeps its own references, so clearing these locals leaves the stored
			// parameters intact.
			objMoveDisplacement = null;
			objMoveTime = null;
			objDwellTime = null;
			objSkewFactor = null;
			objVelocityFactor = null;
			objShortType = null;
			objCurveType = null;
			objGroupID = null;
			objCurveID = null;
			objJerkPercent = null;
			objName = null;
			m_objEntity = null;
		}
		#endregion //end of private functions [PRIVATE]

		#region public properties [PUBLIC]
		/// <summary>
		/// Counts entries in the hashtable: 11 after construction and 20 after the first compute.
		/// </summary>
		public virtual int ParameterCount
		{
			get { return m_objHashTable.Count; }
		}
    
		/// <summary>
		/// Enumerates the Parameter objects in hashtable order, which is not the order they were
		/// added.
		/// </summary>
		public virtual IEnumerator ParameterEnumerator
		{
			get { return m_objHashTable.Values.GetEnumerator(); }
		}
    
		/// <summary>
		/// The setter refuses null with a DataException; unLoad is the way to remove a validator.
		/// </summary>
		public virtual IndexingProfileValidator IndexingProfileValidator
		{
			get { return m_objIndexingProfileValidator; }
			set
			{
				if (value == null)
				{
					throw new DataException("The Profile Validator object does not exist");
				}
				else
					m_objIndexingProfileValidator = value;
			}
		}

		/// <summary>
		/// The getter casts the table entry directly and the setter goes through getParameter; both
		/// rely on the CURVE_TYPE entry that initialize creates, and resolveintosegments copies
		/// this value into every segment.
		/// </summary>
		public virtual string CurveType 
		{
			get{ return ((Parameter)(m_objHashTable[CURVE_TYPE])).StringValue; }		
			set{ getParameter(CURVE_TYPE).StringValue=value; }
		}
		/// <summary>
		/// returns boolean depending on whether the parameters are validatable.
		/// </summary>
		public override bool Valid 
		{
			// True only when move displacement, move time, acceleration time and deceleration time
			// are all positive in SI. The && chain stops reading at the first failure, so a
			// missing derived key is not read once an earlier test fails.
			get
			{
				bool blnValid = false;

				blnValid = this.getSIValue(MOVE_DISPLACEMENT) > 0.0;
				blnValid = blnValid && (this.getSIValue(MOVE_TIME) > 0.0);
				blnValid = blnValid && (this.getSIValue(ACCELERATION_TIME) > 0.0);
				blnValid = blnValid && (this.getSIValue(DECELERATION_TIME) > 0.0);
				return blnValid;
			}
		}
    
		#endregion //end of public properties [PUBLIC]
		
		#region utility functions
		/// <summary>
		/// Returns null for an unknown key rather than throwing, which computeIndexing uses to find
		/// which derived parameters still need creating.
		/// </summary>
		public virtual Parameter getParameter(string strKey)
		{
			return (Parameter)m_objHashTable[strKey];
		}
    
		/// <summary>
		/// Adds a key or replaces an existing Parameter object, dropping its previous value and
		/// unit.
		/// </summary>
		public virtual void setParameter(string strKeyOfParam, Parameter objParameter)
		{
			m_objHashTable[strKeyOfParam] = objParameter;
		}    
    
		/// <summary>
		/// The value is in the parameter's current unit, not SI; use getSIValue for calculations.
		/// </summary>
		public virtual float getValue(string strKey)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			return objTempParam.FloatValue;
		}
    
		public virtual void setValue(string strKey, float fltval)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			objTempParam.FloatValue = fltval;
		}

		/// <summary>
		/// Converts the stored value to SI using the parameter's unit entity and unit ID;
		/// computeIndexing relies on this so mixed user units combine correctly.
		/// </summary>
		public virtual float getSIValue(string strKey)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			UnitConverter unitConv = new UnitConverter();
			float fltRetValue = unitConv.ConvertToSI(objTempParam.FloatValue,objTempParam.UnitEntityID, objTempParam.UnitID);
			return fltRetValue;
		}
    
		/// <summary>
		/// Returns the unit ID only; resolveintosegments copies these IDs onto the matching segment
		/// fields.
		/// </summary>
		public virtual int getUnitID(string strKey)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only");
			}
			return objTempParam.UnitID;
		}
    
		/// <summary>
		/// The unit entity can differ between linear and rotary profiles because computeIndexing
		/// rewrites it for the rotary case.
		/// </summary>
		public virtual int getEntityID(string strKey)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only");
			}
			return objTempParam.UnitEntityID;
		}
    
		/// <summary>
		/// Private, so units change only through setUnit, which restricts which keys may be
		/// changed.
		/// </summary>
		private void setUnitID(string strKey, int intUnitID)
		{
			Parameter objTempParam = (Parameter)m_objHashTable[strKey];
			if (objTempParam == null)
			{
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only");
			}
			objTempParam.UnitID = intUnitID;
		}
		#endregion
    
		#region Testing.
		/// <summary>
		/// Standalone check: a linear profile with dwell time, move time and move displacement each
		/// 1, computed with the default skew 0.5 and velocity factor 1.5.
		/// </summary>
		[STAThread]
		public static void Main(string[] args)
		{
			// With these inputs taken as SI values, the compute gives peak velocity 1.5, ramp
			// times 0.333 and a cruise time of 0.333, so all four segments are built, the dwell
			// segment lasting 1.
			IndexingProfile obj = new IndexingProfile();
			obj.ProfileType = IndexingProfile.LINEARPROFILE;	
			obj.setMotionParam(IndexingProfile.DWELL_TIME , (float)1.0);
			obj.setMotionParam(IndexingProfile.MOVE_TIME , (float)1.0); 
			obj.setMotionParam(IndexingProfile.MOVE_DISPLACEMENT , (float)1.0);
			// No validator is set, so ComputeProfile goes straight to computeIndexing and then
			// resolveintosegments.
			obj.ComputeProfile();
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Converts the value form the base units to user defined units based on the key provided.
		/// Checks are made to ensure the key exists in its parameter list.
		/// </summary>
		/// <param name="strKey"></param>
		/// <param name="fltValue"></param>
		/// <returns></returns>
		protected internal virtual float fromSIValue(string strKey, float fltValue)
		{
			// Inverse of getSIValue: turns an SI result into the unit currently set on the target
			// parameter, so derived values are stored in the user's chosen units.
			float fltRetValue = (float)0.0;
			Parameter temp = (Parameter)m_objHashTable[strKey];
			if ( temp == null )
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			// A new converter is created for each conversion, as in getSIValue; the conversion
			// uses the parameter's own entity and unit IDs.
			UnitConverter objUnitConvertor = new UnitConverter();
			fltRetValue = objUnitConvertor.ConvertFromSI(fltValue, temp.UnitEntityID, temp.UnitID);
			return fltRetValue;
		}
		#endregion
	}
}
