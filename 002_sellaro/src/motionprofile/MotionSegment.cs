using System;
using System.Collections;
using sellaro;
using sellaro.sizing;
using sellaro.units;
using sellaro.exception;
using sellaro.motionprofile;

namespace sellaro.motionprofile
{
	/// <summary>
	/// Summary description for MotionSegment.
	/// </summary>
	public abstract class MotionSegment : ICloneable, DBPersistent
	{
			
		#region Constants 
		/// <summary>
		///Constant for identifying Initial Velocity
		/// </summary>
		public const string INITIAL_VELOCITY = "INITIAL_VELOCITY";
		/// <summary>
		///Constant for identifying Final Velocity
		/// </summary>
		public const string FINAL_VELOCITY = "FINAL_VELOCITY";
		/// <summary>
		///Constant for identifying Time /s
		/// </summary>
		public const string TIME = "TIME";
		/// <summary>
		///Constant for identifying Displacement
		/// </summary>
		public const string DISPLACEMENT = "DISPLACEMENT";
		/// <summary>
		///Constant for identifying Acceleration
		/// </summary>
		public const string ACCELERATION = "ACCELERATION";
		/// <summary>
		///Constant for identifying Curve Type
		/// </summary>
		public const string CURVE_TYPE = "CURVE_TYPE";
		/// <summary>
		///Constant for specifying linear movement
		/// </summary>
		public const string CURVE_LINEAR = "CURVE_LINEAR";
		/// <summary>
		///Constant for specifying S curve of full movement
		/// </summary>
		public const string CURVE_S_FULL = "CURVE_S_FULL";
		/// <summary>
		///Constant for specifying S curve of 5 by 8
		/// </summary>
		public const string CURVE_S_5_8 = "CURVE_S_5_8";
		/// <summary>
		///Constant for specifying S curve of 1 by 4
		/// </summary>
		public const string CURVE_S_1_4 = "CURVE_S_1_4";
		/// <summary>
		///Constant for specifying linear profile
		/// </summary>
		public const string LINEARPROFILE = "LINEARPROFILE";
		/// <summary>
		///Constant for specifying rotary profile
		/// </summary>
		public const string ROTARYPROFILE = "ROTARYPROFILE";
		/// <summary>
		///Constant for identifying Shortcut Type
		/// </summary>
		public const string SHORTCUT_TYPE = "SHORTCUT_TYPE";
		/// <summary>
		///Constant for identifying Name
		/// </summary>
		public const string NAME = "NAME";
		/// <summary>
		/// Constant for identifying Jerk.
		/// </summary>
		public const string JERK_PERCENTAGE="JERK_PERCENTAGE";
		/// <summary>
		///Constant for identifying group id for segment
		/// </summary>
		public const string GROUP_ID="GROUP_ID";	
		/// <summary>
		///Constant for identifying curve group id for segment
		/// </summary>
		public const string CURVE_ID="CURVE_ID";	
		#endregion

		protected internal Hashtable m_objHashTable;

		/// <summary>
		/// This string specifies the movement type LinearProfile or RotaryProfile
		/// </summary>
		protected internal string m_strSegmentType = "" ;

		internal MotionSegmentValidator m_objMotionSegmentValidator;
		internal LoadParameters m_objLoadParam;
		private bool m_bAutoCalculate;
		private string m_strEnteredCombo;
		private int intStore;

		public MotionSegment()
		{
			m_strEnteredCombo = "" ;
			m_bAutoCalculate = false ;
			intStore = 0 ;
			m_objMotionSegmentValidator = null ;
			// Wraps the table so single reads and writes are synchronized. A sequence such as get
			// then set is still not atomic. The capacity and load factor only size the table; they
			// do not limit how many keys it holds.
			m_objHashTable =  Hashtable.Synchronized(new Hashtable(22, 0.3f));
			// This is a virtual call from the constructor, so a subclass override runs before the
			// subclass constructor body does.
			initialize();			
		}
		public abstract Object Clone();

		#region Public Properties
		public virtual int ParameterCount
		{
			get
			{
				// Counts every stored key, including the name, curve, group and jerk entries, not
				// just the five motion values.
				return this.m_objHashTable.Count;
			}
		}
		public virtual IEnumerator ParameterEnumerator
		{
			get
			{
				// Values come back in hash order, not in insertion order or constant order.
				return this.m_objHashTable.Values.GetEnumerator();;
			}
		}
		/// <summary>
		///	This property sets whether the Segments have to be auto or manual calculated
		/// </summary>
		public virtual bool AutoCalculate
		{
			set
			{
				m_bAutoCalculate = value ;
			}
		}
		/// <summary>
		/// This property returns whether the segments are set to auto calculate or manual calculate
		/// </summary>
		public virtual bool AutoCalculateStatus
		{
			get
			{
				return m_bAutoCalculate ;
			}
		}
		/// <summary>
		///Gets or Sets the Segment validator class which was used to validate the motion segment.
		/// </summary>
		public virtual MotionSegmentValidator SegmentValidator
		{
			get
			{
				return m_objMotionSegmentValidator ;
			}

			set
			{
				// A null validator is rejected here. unLoad is the only way to clear it, which
				// turns compute back to the unvalidated path.
				if(value == null)
				{
					throw new DataException("The Segment Validator object does not exist") ;
				}
				m_objMotionSegmentValidator = value ;
			}
		}
		/// <summary>
		/// Gets or sets curve of the segment.
		/// </summary>
		public virtual String CurveType
		{
			get
			{
				return getStringValue(CURVE_TYPE);
			}
 
			set
			{
				// Throws a NullReferenceException instead of a CollectionException if CURVE_TYPE
				// was never registered, because getParameter does no check.
				getParameter(CURVE_TYPE).StringValue = value;
			}
		}
		/// <summary>
		/// Gets or Sets the Load parameters of the motion segment.
		/// </summary>
		public virtual LoadParameters Load
		{
			set
			{
				m_objLoadParam = value ;
			}
			get
			{
				return m_objLoadParam ;
			}
		}
		/// <summary>
		///returns the profile type as rotary
		///or linear.
		/// </summary>
		public virtual string ProfileType
		{
			get
			{
				// The backing field belongs to this instance, so the value is this segment's own.
				return m_strMotionType ;
			}
		}

		#endregion
		#region  Methods 

		/// <summary>
		/// This method sets the parameters.
		/// </summary>
		/// <param name="strKeyOfParam">Type of the parameter</param>
		/// <param name="objParameter">Parameter object</param>
		public virtual void setParameter(string strKeyOfParam, Parameter objParameter)
		{
			// Adding under an existing key replaces the earlier Parameter. Subclasses rely on this
			// to override base defaults.
			m_objHashTable[strKeyOfParam]= objParameter ;
		}
		/// <summary>
		/// This method returns the parameter as String type.
		/// </summary>
		/// <param name="strKey">Type of the parameter </param>
		/// <returns>Parameter as string</returns>
		public virtual String getStringValue(String strKey)
		{
			// The indexer returns null for a missing key instead of throwing, so the null check
			// below is the only guard.
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			return objParam.StringValue ;
		}

		/// <summary>
		/// This method returns the parameters.
		/// </summary>
		/// <param name="strKey">Type of the parameter</param>
		/// <returns>Parameter</returns>
		public virtual float getValue(String strKey)
		{
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			return objParam.FloatValue ;
		}

		/// <summary>
		/// This method sets the parameters.
		/// </summary>
		/// <param name="strKey">Type of the parameter</param>
		/// <param name="fltval">float value of the parameter</param>
		public virtual void setValue(String strKey,float  fltval)
		{
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			objParam.FloatValue = fltval ;
		}

		/// <summary>
		/// This method returns parameter in system unit.
		/// </summary>
		/// <param name="strKey">Type of the parameters</param>
		/// <returns>Parameter in system units</returns>
		public virtual float getSIValue(string strKey)
		{
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}
			// Converts using this parameter's own unit entity and unit ID. Changing UnitID changes
			// the SI result of the same stored number.
			UnitConverter objConverter = new UnitConverter();

			float fltval = objConverter.ConvertToSI(objParam.FloatValue, objParam.UnitEntityID, objParam.UnitID) ;
			return fltval;
		}

		/// <summary>
		/// This method returns the unit Id associated with parameter.
		/// </summary>
		/// <param name="strKey">Type of the parameters</param>
		/// <returns>Unit Id</returns>
		public virtual int getUnitID(String strKey)
		{
			Parameter objParam = (Parameter)m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only");
			}
			return objParam.UnitID;
		}

		/// <summary>
		/// This method sets the unit Id associated with parameter.
		/// </summary>
		/// <param name="strKey">Type of the parameters</param>
		/// <param name="intUnitID">Unit Id</param>
		public virtual void setUnitID(String strKey, int intUnitID)
		{
			Parameter objParam = (Parameter)m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only");
			}
			objParam.UnitID = intUnitID;
		}

		/// <summary>
		/// This method calculates the remaining parameters of the segment.
		/// </summary>
		/// <param name="intSegNo">Index of the specifired Segment</param>
		public virtual void calculate(int intSegNo)
		{
			// caseType returns 0 until three distinct motion values have been entered. A 0 falls
			// through to default and changes nothing.
			switch(caseType())
			{
				case 1:  
					compute(1, intSegNo) ;
					break ;

				case 2:  
					compute(2, intSegNo) ;
					break ;
				case 3: 
					compute(3, intSegNo) ;
					break ;

				case 4: 
					compute(4, intSegNo) ;
					break ;

				case 5: 
					compute(5, intSegNo) ;
					break ;

				case 6: 
					compute(6, intSegNo) ;
					break ;
				default: 
				{
				}break ;	
			}
			return ;
		}

		/// <summary>
		/// Computes the parameters and sets value of the remaining parameters.
		/// </summary>
		/// <param name="intType">Corresponding parameteric values</param>
		/// <param name="intSegNo">Segment Number</param>
		private void compute(int intType, int intSegNo)
		{
			float fltTime = 0 ;
			float fltDistance = 0 ;
			float fltAcceleration = 0 ;
			float fltVelocity = 0 ;

			switch(intType)
			{
				case 1:  
					if(SegmentValidator == null)
					{
						// Example: v0=0, v1=2, a=1 gives t=2 and s=(2+0)*2/2=2. a=0 makes the
						// division a float division by zero, which gives Infinity or NaN and does
						// not throw.
						fltTime = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/getSIValue(ACCELERATION)  ;
						fltDistance = (getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY))*fltTime/2 ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltTime = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/getSIValue(ACCELERATION)  ;
						fltDistance = (getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY))*fltTime/2 ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+". " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;

				case 2: 
					if(SegmentValidator == null)
					{
						// Example: v0=1, v1=3, t=2 gives a=1 and s=4.
						fltAcceleration = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/getSIValue(TIME)  ;
						fltDistance = (getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY))*getSIValue(TIME)/2 ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltAcceleration = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/getSIValue(TIME)  ;
						fltDistance = (getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY))*getSIValue(TIME)/2 ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+". " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;


				case 3: 
					if(SegmentValidator == null)
					{
						// Example: v0=1, a=2, t=3 gives v1=7 and s=(7+1)*3/2=12.
						fltVelocity = getSIValue(ACCELERATION)*getSIValue(TIME) + getSIValue(INITIAL_VELOCITY) ;
						fltDistance = (fltVelocity+getSIValue(INITIAL_VELOCITY))*getSIValue(TIME)/2 ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltVelocity = getSIValue(ACCELERATION)*getSIValue(TIME) + getSIValue(INITIAL_VELOCITY) ;
						fltDistance = (fltVelocity+getSIValue(INITIAL_VELOCITY))*getSIValue(TIME)/2 ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;
						setValue(DISPLACEMENT,fromSIValue(DISPLACEMENT,fltDistance)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+". " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;

				case 4: 
					if(SegmentValidator == null)
					{
						// Example: s=3, v0=1, v1=2 gives t=2 and a=0.5. If v0+v1 is 0, t is not
						// finite.
						fltTime = (2*getSIValue(DISPLACEMENT))/(getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY)) ;
						fltAcceleration = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/fltTime ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltTime = (2*getSIValue(DISPLACEMENT))/(getSIValue(FINAL_VELOCITY)+getSIValue(INITIAL_VELOCITY)) ;
						fltAcceleration = (getSIValue(FINAL_VELOCITY) - getSIValue(INITIAL_VELOCITY))/fltTime ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+". " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;

				case 5: 
					if(SegmentValidator == null)
					{
						// This is the positive root of s = v0*t + a*t²/2. Example: v0=0, a=2, s=4
						// gives t=(0+√16)/2=2 and v1=4. A negative radicand gives NaN, and a=0
						// divides by zero.
						fltTime = (-getSIValue(INITIAL_VELOCITY)+(float)Math.Sqrt(getSIValue(INITIAL_VELOCITY)*getSIValue(INITIAL_VELOCITY)+2*getSIValue(ACCELERATION)*getSIValue(DISPLACEMENT)))/getSIValue(ACCELERATION) ;
						fltVelocity = getSIValue(ACCELERATION)*fltTime + getSIValue(INITIAL_VELOCITY) ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltTime = (-getSIValue(INITIAL_VELOCITY)+(float)Math.Sqrt(getSIValue(INITIAL_VELOCITY)*getSIValue(INITIAL_VELOCITY)+2*getSIValue(ACCELERATION)*getSIValue(DISPLACEMENT)))/getSIValue(ACCELERATION) ;
						fltVelocity = getSIValue(ACCELERATION)*fltTime + getSIValue(INITIAL_VELOCITY) ;
						setValue(TIME,fromSIValue(TIME,fltTime)) ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+" " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;

				case 6: 
					if(SegmentValidator == null)
					{
						// Example: s=6, t=2, v0=1 gives v1=2*6/2-1=5 and a=(5-1)/2=2.
						fltVelocity = 2*getSIValue(DISPLACEMENT)/(getSIValue(TIME)) - getSIValue(INITIAL_VELOCITY) ;
						fltAcceleration = (fltVelocity - getSIValue(INITIAL_VELOCITY))/getSIValue(TIME) ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;
					}
					else
					{
						// use beforeCalculateSegment to validate the segment object according to the motion profile before calculations
						if(!SegmentValidator.beforeCalculateSegment(this))
						{
							throw new DataException("In Segment No: "+intSegNo+" :" + SegmentValidator.LastMessage) ;
						}
						fltVelocity = 2*getSIValue(DISPLACEMENT)/(getSIValue(TIME)) - getSIValue(INITIAL_VELOCITY) ;
						fltAcceleration = (fltVelocity - getSIValue(INITIAL_VELOCITY))/getSIValue(TIME) ;
						setValue(FINAL_VELOCITY,fromSIValue(FINAL_VELOCITY,fltVelocity)) ;
						setValue(ACCELERATION,fromSIValue(ACCELERATION,fltAcceleration)) ;

						// use afterCalculateSegment to validate the segment object according to the motion profile after calculations
						if(!SegmentValidator.afterCalculateSegment(this))
						{
							throw new DataException("The following error occured during computation of segment No: "+intSegNo+". " + SegmentValidator.LastMessage + "Computation cannot continue.") ;
						}
					}
					break ;
				default : 
					return ;
			}
			return ;
		}
		/// <summary>
		/// Returns the type of the parameter.
		/// </summary>
		/// <param name="param">Parameter</param>
		/// <returns>Type of the parameter</returns>
		private int parameterType (string param)
		{
			int intCase = 0 ;
			// This compares references, so only the constants themselves (or interned equal
			// literals) match. An equal string built at run time maps to 0.
			if ((object)param == (object)INITIAL_VELOCITY)
			{
				intCase = 1 ;
			}
			else if((object)param ==  (object)FINAL_VELOCITY)
			{
				intCase = 2 ;
			}
			else if((object)param ==  (object)TIME)
			{
				intCase = 3 ;
			}
			else if ((object)param == (object)DISPLACEMENT)
			{
				intCase = 4 ;
			}
			else if ((object)param == (object)ACCELERATION)
			{
				intCase = 5 ;
			}
			else if ((object)param == (object)JERK_PERCENTAGE)
			{
				intCase = 6 ;
			}
			return intCase ;
		}
		/// <summary>
		/// Returns the case type based on the enetered combo and called corresponding parameteric value.
		/// </summary>
		/// <returns>Case type</returns>
		private int caseType()
		{
			// Codes are 1 initial velocity, 2 final velocity, 3 time, 4 displacement, 5
			// acceleration. The first matching triple wins. Every case needs initial velocity, so
			// a combo without "1" or one holding "6" yields 0.
			int intCase = 0 ;
			if ((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("2") >= 0 && m_strEnteredCombo.IndexOf("5") >= 0))
			{
				intCase = 1 ;
			}
			else if((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("2") >= 0 && m_strEnteredCombo.IndexOf("3") >= 0))
			{
				intCase = 2 ;
			}
			else if((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("3") >= 0 && m_strEnteredCombo.IndexOf("5") >= 0))
			{
				intCase = 3 ;
			}
			else if ((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("2") >= 0 && m_strEnteredCombo.IndexOf("4") >= 0))
			{
				intCase = 4 ;
			}
			else if((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("4") >= 0 && m_strEnteredCombo.IndexOf("5") >= 0))
			{
				intCase = 5 ;
			}
			else if ((m_strEnteredCombo.IndexOf("1") >= 0 && m_strEnteredCombo.IndexOf("3") >= 0 && m_strEnteredCombo.IndexOf("4") >= 0))
			{
				intCase = 6 ;
			}
			return intCase ;
		}

		/// <summary>
		/// This method returns the parameter in user defined Units
		/// </summary>
		/// <param name="strKey">Type of the parameter</param>
		/// <param name="fltValue">Parameter</param>
		/// <returns>Parameter in user defined system of units</returns>
		private float fromSIValue(String strKey ,float fltValue)
		{
			float fltUpdatedValue = 0;
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			if(objParam == null)
			{
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			}

			UnitConverter objConverter = new UnitConverter() ;
			fltUpdatedValue = objConverter.ConvertFromSI(fltValue, objParam.UnitEntityID, objParam.UnitID);
			return fltUpdatedValue ;
		}

		/// <summary>
		/// This method sets the desired units for the given motion profile parameter.
		/// </summary>
		/// <param name="intUnitID">Unit ID</param>
		/// <param name="strMotionParamConst">Type of the motion profile parameter</param>
		public virtual void setUnit(int intUnitID, String strMotionParamConst)
		{
			// Jerk (type 6) is not accepted here and falls to the exception.
			switch(parameterType(strMotionParamConst))
			{
				case 1 : 
					setUnitID(INITIAL_VELOCITY , intUnitID) ;
					break ;

				case 2 : 
					setUnitID(FINAL_VELOCITY , intUnitID) ;
					break ;

				case 3 : 
					setUnitID(TIME, intUnitID) ;
					break ;
				case 4: 
					setUnitID(DISPLACEMENT , intUnitID) ;
					break ;

				case 5 : 
					setUnitID(ACCELERATION , intUnitID) ;
					break ;
				default : 
					throw new DataException("Invalid Parameter") ;
			}
		}
		/// <summary>
		/// Returns whether the particular parameter was entered or not
		/// </summary>
		/// <param name="strMotionParamConst">Motion Parameter</param>
		/// <returns>True or False</returns>
		public virtual bool wasEntered (String strMotionParamConst)
		{ 
			// This reflects the current combo only. A value dropped from it reports false even
			// though its number is still stored.
			switch(parameterType(strMotionParamConst))
			{
				case 1 : 
					if( m_strEnteredCombo.IndexOf("1") >= 0)
					{
						return true ;
					}
					else
					{
						return false ;
					}

				case 2 : 
					if (m_strEnteredCombo.IndexOf("2") >= 0)
					{
						return true ;
					}
					else
					{
						return false ;
					}

				case 3 : 
					if(m_strEnteredCombo.IndexOf("3") >= 0)
					{
						return true ;
					}
					else
					{
						return false ;
					}
				case 4: 
					if(m_strEnteredCombo.IndexOf("4") >= 0)
					{
						return true ;
					}
					else
					{
						return false ;
					}

				case 5 : 
					if (m_strEnteredCombo.IndexOf("5") >= 0)
					{
						return true ;
					}
					else
					{
						return false ;
					}
				default : 
					throw new DataException("Invalid Parameter") ;
			}
		}
		/// <summary>
		/// This method sets the Motion profile parameter
		/// </summary>
		/// <param name="strMotionParamConst">Motion Parameter</param>
		/// <param name="fltMotionParam">Motion Parameter</param>
		/// <param name="intSegNo">Segment number</param>
		public virtual void setMotionParam(String strMotionParamConst, float fltMotionParam, int intSegNo)
		{

			// The combo is updated before the value is stored, so an invalid key still throws
			// before either change is made.
			switch(parameterType(strMotionParamConst))
			{
				case 1 : 
					makeStringCombo("1") ;
					setValue(INITIAL_VELOCITY, fltMotionParam) ;
					break ;
				case 2 : 
					makeStringCombo("2") ;
					setValue(FINAL_VELOCITY, fltMotionParam) ;
					break ;
				case 3 : 
					makeStringCombo("3") ;
					setValue(TIME, fltMotionParam) ;
					break ;
				case 4: 
					makeStringCombo("4") ;
					setValue(DISPLACEMENT, fltMotionParam) ;
					break ;

				case 5 : 
					makeStringCombo("5") ;
					setValue(ACCELERATION, fltMotionParam) ;
					break ;
				case 6 : 
					makeStringCombo("6") ;
					setValue(JERK_PERCENTAGE, fltMotionParam) ;
					break ;
				default:
					throw new DataException("The Motion Parameter entered is not a valid one.") ;
			}

			// The counter stops at 3. From the third entry on, every call recalculates when
			// auto-calculate is on, even if the combo is not a solvable triple.
			intStore ++ ;
			if(intStore >= 3) 
			{
				intStore= 3 ;
				if (m_bAutoCalculate)
				{
					calculate(intSegNo) ;
				}
			}
		}
		/// <summary>
		/// This method compares the two combos and sets the string value.
		/// </summary>
		/// <param name="strCombo">The Parameteric combination</param>
		private void makeStringCombo(String strCombo)
		{
			// The combo holds at most three codes. Example: "125" plus "3" drops the middle code
			// to give "153". A code already present while the combo is shorter than three is
			// ignored. When the combo is full, the new code is appended after dropping the middle
			// one, unless it is already present. The jerk code is not a motion value and is not kept.
			if (strCombo == "6")
			{
				return ;
			}
			if(m_strEnteredCombo.IndexOf(strCombo)== -1 && m_strEnteredCombo.Length<3)
			{
				m_strEnteredCombo += strCombo;
			}
			else
			{
				if (m_strEnteredCombo.Length == 3 && m_strEnteredCombo.IndexOf(strCombo) == -1)
				{
					m_strEnteredCombo = m_strEnteredCombo.Substring(0,1) + m_strEnteredCombo.Substring(2,1) ;
					m_strEnteredCombo += strCombo;
				}
			}
			return ;
		}

		/// <summary>
		/// This method returns the parameter
		/// </summary>
		/// <param name="strMotionParamConst">Motion Parameter</param>
		/// <returns>Parameter</returns>
		public virtual float getMotionParam(string strMotionParamConst)
		{ 
			switch(parameterType(strMotionParamConst))
			{
				case 1 : 
					return getValue(INITIAL_VELOCITY) ;

				case 2 : 
					return getValue(FINAL_VELOCITY) ;

				case 3 : 
					return getValue(TIME) ;

				case 4: 
					return getValue(DISPLACEMENT) ;

				case 5 : 
					return getValue(ACCELERATION) ;
				
				case 6 : 
					return getValue(JERK_PERCENTAGE) ;
					
				default : 
					throw new DataException("The Parameter passed is not a valid one." + "Either the parameter does not exist or the spelling is wrong.") ;
			}
		}
		/// <summary>
		/// Returns the parameter. 
		/// </summary>
		/// <param name="strKey">Key</param>
		/// <returns>Returns the parameter</returns>
		public virtual Parameter getParameter(string strKey)
		{
			// Returns null for an unknown key. Callers must check, unlike the typed getters, which
			// throw.
			Parameter objParam = (Parameter) m_objHashTable[strKey] ;
			return objParam ;
		}

		/// <summary>
		/// This method makes a shallow copy for the specified Motion Profile Object.
		/// </summary>
		/// <returns>Motion Profile object which gets cloned(Line)</returns>
		protected internal virtual MotionSegment cloneMe()
		{
			MotionSegment objMotionSegment = null ;
			// MemberwiseClone shares the same parameter table and validator with the copy, so
			// changing a Parameter through either one affects both.
			objMotionSegment = (MotionSegment)this.MemberwiseClone();
			return objMotionSegment;
		}

		/// <summary>
		/// This method removes the validation on Segments.
		/// </summary>
		public virtual void unLoad()
		{
			// After this, compute skips the before and after checks.
			this.m_objMotionSegmentValidator = null ;
		}
		protected internal virtual void initialize()
		{
			// Only keys common to all segments are registered here. Motion values come from the
			// subclass override, and every getter throws for them until it runs.
			Parameter objTypeOfProfile = new Parameter(SHORTCUT_TYPE, 1, "");

			Parameter objCurveType = new Parameter(CURVE_TYPE, 1, "");

			// Group and curve IDs default to 100 and jerk to 0. All three use unit entity 999.
			Parameter objJerk = new Parameter(JERK_PERCENTAGE,2,"",0,UnitSelection.getDefaultUnitID(999),999, false);
			Parameter objGId = new Parameter (GROUP_ID, 2, "",100,UnitSelection.getDefaultUnitID(999),999, false);
			Parameter objCId = new Parameter (CURVE_ID, 2, "",100,UnitSelection.getDefaultUnitID(999),999, false);
			Parameter objName = new Parameter (NAME, 1, "") ;

			setParameter(SHORTCUT_TYPE, objTypeOfProfile);
			setParameter(CURVE_TYPE, objCurveType);
			setParameter(JERK_PERCENTAGE , objJerk);
			setParameter(GROUP_ID , objGId);
			setParameter(CURVE_ID, objCId);
			setParameter (NAME, objName) ;
			
			objTypeOfProfile = null;
			objCurveType = null;
			objJerk = null;
			objGId = null;
			objCId = null;
			objName = null ;
		}
		#endregion

		#region Fields
		protected internal string m_strMotionType="";
		#endregion
	}
}
