using System;
using sellaro.sizing;
using sellaro.motionprofile;
using sellaro.exception;
using sellaro.units;

namespace quavavia.motionProfile
{
	/// <summary>
	/// Summary description for MotionCamSegment.
	/// </summary>
	public class MotionCamSegment : MotionProfile, DBPersistent
	{
		// the constant string are the keys to the Dynamic hashtable
		public const string SHORTCUT_TYPE = "SHORTCUT_TYPE";
		public const string START_RATIO = "START_RATIO";
		public const string END_RATIO = "END_RATIO";
		public const string MASTER_DISTANCE = "MASTER_DISTANCE";
		public const string SLAVE_DISTANCE = "SLAVE_DISTANCE";
		public const string MASTER_VELOCITY = "MASTER_VELOCITY";
		
		//variables to hold the input SI value
		private float m_StartRatio;
		private float m_EndRatio;
		private float m_MasterDis;
		private float m_SlaveDis;
		private float m_MasterVelocity;

		/// <summary>
		/// Gets the enumerator for the hashtable which holds the parameter
		/// </summary>
		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objMotionCamHash.Values.GetEnumerator();
			}
		}

		/// <summary>
		/// Gets the number of parameters in motioncam.
		/// </summary>
		public virtual int ParameterCount
		{
			get
			{
				return m_objMotionCamHash.Count;
			}
		}
		//hashtable to store the parameters
		private System.Collections.Hashtable m_objMotionCamHash = null;



		/// <summary>
		/// Initializes a new instance of the <see cref="MotionCamSegment"/> class.
		/// </summary>
		public MotionCamSegment()
		{
			m_objMotionCamHash = new System.Collections.Hashtable(9) ;
			initialize();
		}


		/// <summary>
		/// This method will add Parameters into the Hashtable
		/// </summary>
		private void initialize() 
		{
			// All six entries start at 0 with unit and entity ID 0. Resolving before real values
			// are set divides by a zero master velocity, and float division then yields infinity
			// or NaN rather than an exception.
			Parameter objParam1 = new Parameter(SHORTCUT_TYPE, 2, "" , 0f , 0
				, 0 ,  true) ;
			Parameter objParam2 = new Parameter(START_RATIO, 2, "" , 0f , 0
				, 0 ,  true ) ;
			Parameter objParam3 = new Parameter(END_RATIO, 2, "" , 0f , 0
				, 0 , true ) ;
			Parameter objParam4 = new Parameter(MASTER_DISTANCE, 2, "" , 0f , 0
				, 0 , true ) ;
			Parameter objParam5 = new Parameter(SLAVE_DISTANCE, 2, "" , 0f , 0
				, 0 , true) ;
			Parameter objParam6 = new Parameter(MASTER_VELOCITY, 2, "" , 0f , 0
				, 0 , true ) ;

			// storing the parameters into the hashtable
			setParameter(SHORTCUT_TYPE, objParam1);
			setParameter(START_RATIO, objParam2);
			setParameter(END_RATIO, objParam3);
			setParameter(MASTER_DISTANCE, objParam4);
			setParameter(SLAVE_DISTANCE, objParam5);
			setParameter(MASTER_VELOCITY, objParam6);
			
			objParam1 = null;
			objParam2 = null;
			objParam3 = null;
			objParam4 = null;
			objParam5 = null;
			objParam6 = null;
		}

		/// <summary>
		/// Sets the parameter corresponding to the key 
		/// </summary>
		/// <param name="strKeyOfParam">Key of the parameter</param>
		/// <param name="objParameter">object of Type Parameter</param>
		public virtual void setParameter(string strKeyOfParam, Parameter objParameter)
		{
			m_objMotionCamHash[strKeyOfParam] = objParameter ;
		}

		/// <summary>
		/// Gets the Parameter object corresponding to the key strKey
		/// </summary>
		/// <param name="strKey">Key of the parameter</param>
		/// <returns>Returns the Parameter object</returns>
		public virtual Parameter getParameter(string strKey)
		{
			return (Parameter)m_objMotionCamHash[strKey] ;
		}

		/// <summary>
		/// This method is used to resolve the motion cam shortcut
		/// segment parameters on the basis of the Master& Slaves speeds.
		/// </summary>
		public virtual void ComputeProfile()
		{
			resolveintosegments();
		}

		/// <summary>
		/// Resolves the acceleration values.
		/// </summary>
		public virtual void resolveintosegments()
		{
			MotionSegment objMotionSegment = null;
			// m_strProfileType is static on MotionProfile, so the segment kind follows whichever
			// profile type was set last for any profile.
			if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
				objMotionSegment= new LinearSegment() ;
			else
				objMotionSegment= new RotarySegment() ;
			m_StartRatio =  getSIValue(START_RATIO);
			m_EndRatio =  getSIValue(END_RATIO);
			m_MasterDis =  getSIValue(MASTER_DISTANCE);
			m_SlaveDis =  getSIValue(SLAVE_DISTANCE);
			m_MasterVelocity =  getSIValue(MASTER_VELOCITY);

			// Slave speeds are ratio times master speed. With ratios 0.5 and 1.5 and a master
			// velocity of 10, these are 5 and 15.
			float fltStartSpeed = m_StartRatio * m_MasterVelocity;
			float fltEndSpeed = m_EndRatio * m_MasterVelocity;
			
			// Time for the master to cover its distance, for example 20 / 10 = 2 s. This gives an
			// acceleration of (15 − 5) / 2 = 5.
			float fltTimeDuration =  m_MasterDis / m_MasterVelocity;
			
			float fltAcceleration =( fltEndSpeed - fltStartSpeed) / fltTimeDuration;

			objMotionSegment.setMotionParam ("INITIAL_VELOCITY",fltStartSpeed,1);
			objMotionSegment.setMotionParam ("FINAL_VELOCITY",fltEndSpeed,1);
			// Slave distance is taken as entered, not derived from the speeds. For a
			// constant-acceleration segment it agrees with them only when it equals (start + end)
			// / 2 × time, here 10 × 2 = 20.
			objMotionSegment.setMotionParam ("DISPLACEMENT",m_SlaveDis,1);
			objMotionSegment.setMotionParam ("TIME",fltTimeDuration,1);
			objMotionSegment.setMotionParam ("ACCELERATION",fltAcceleration,1);

			objMotionSegment.setUnit(1,"ACCELERATION");
			objMotionSegment.setUnit(1,"INITIAL_VELOCITY");
			objMotionSegment.setUnit(1,"FINAL_VELOCITY");
			objMotionSegment.setUnit(1,"DISPLACEMENT");
			objMotionSegment.setUnit(1,"TIME");
			objMotionSegment.CurveType = "LINEARPROFILE";
			// AdvancedMotionProfile reads the resolved segment back with getSegment(1).
			addSegment(objMotionSegment,1);
		}


		/// <summary>
		///  Gets the SI value of the property 
		/// </summary>
		/// <param name="strKey">Key of the Parameter,SHORTCUT_TYPE,
		/// START_RATIO,END_RATIO,MASTER_DISTANCE,SLAVE_DISTANCE,MASTER_VELOCITY</param>
		/// <returns>returns the value of the member </returns>
		public virtual float getSIValue(string strKey)
		{
			// Unlike getParameter, which returns null, an unknown key throws here.
			Parameter objParameter = (Parameter)m_objMotionCamHash[strKey] ;
			if (objParameter == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only") ;

			UnitConverter cnv = new UnitConverter() ;
			// Converts from the unit and entity stored on the parameter, so entering a value in
			// another unit needs both IDs set to match.
			float fltSIValue = cnv.ConvertToSI(objParameter.FloatValue ,objParameter.UnitEntityID , objParameter.UnitID ) ;
			return fltSIValue ;
		}

		/// <summary>
		/// Gets the unit ID for the parameter 
		/// </summary>
		/// <param name="strKey">Key of the Parameter,SHORTCUT_TYPE,
		/// START_RATIO,END_RATIO,MASTER_DISTANCE,SLAVE_DISTANCE,MASTER_VELOCITY</param>
		/// <returns>Unit ID , value defined in constants file of units package</returns>
		public virtual int getUnitID(string strKey)
		{
			Parameter objParameter = (Parameter)m_objMotionCamHash[strKey] ;
			if (objParameter == null)
				throw new CollectionException("Invalid key value. Please use constants as provided in the component class only") ;
			return objParameter.UnitID;
		}

		/// <summary>
		/// Gets the Value of the  Parameter
		/// </summary>
		/// <param name="strKey">Key of the Parameter,SHORTCUT_TYPE,
		/// START_RATIO,END_RATIO,MASTER_DISTANCE,SLAVE_DISTANCE,MASTER_VELOCITY</param>
		/// <returns>Value of the Parameter</returns>
		public virtual float getValue(string strKey)
		{
			Parameter objParameter = (Parameter)m_objMotionCamHash[strKey] ;
			if (objParameter == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only") ;
			return objParameter.FloatValue ;
		}


	}

}
