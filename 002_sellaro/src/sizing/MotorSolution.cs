using System.Collections;
using sellaro.exception;
using sellaro.units;

namespace sellaro.sizing
{
	/// <summary>
	/// Summary description for MotorSolution.
	/// </summary>
	public abstract class MotorSolution
	{
		/// <summary>
		/// Keys are the constants below; each maps to a Parameter holding a value and its unit.
		/// </summary>
		protected internal System.Collections.Hashtable m_objHash;	
		/// <summary>
		/// This count is captured once in the constructor and is not updated by later setParameter
		/// calls.
		/// </summary>
		protected internal int m_ParameterCount;
		protected internal bool m_bID;

		public const string MOTORMODEL = "MOTORMODEL";
		public const string DRIVEMODEL = "DRIVEMODEL";
		public const string DRIVE_C_CURRENT = "DRIVE_C_CURRENT";
		public const string DRIVE_P_CURRENT = "DRIVE_P_CURRENT";
		public const string MAXSPEED = "MAXSPEED";
		public const string MOTOR_INERTIA = "MOTOR_INERTIA";
		public const string MOTOR_INERTIA_BRAKE = "MOTOR_INERTIA_BRAKE";
		public const string MOTOR_C_CURRENT = "MOTOR_C_CURRENT";
		public const string MOTOR_P_CURRENT = "MOTOR_P_CURRENT";
		public const string SYS_VOLTAGE = "SYS_VOLTAGE";
		public const string SYS_POWER = "SYS_POWER";
		public const string SYS_HP = "SYS_HP";
		public const string CONTINUOUS_TORQUE = "CONTINUOUS_TORQUE";
		public const string PEAK_TORQUE = "PEAK_TORQUE";
		public const string SYS_EFFICIENCY = "SYS_EFFICIENCY";		
		public const string DEFAULT_FREQ = "DEFAULT_FREQ";
		public const string RATED_SPEED = "RATED_SPEED";
		public const string RATED_TORQUE = "RATED_TORQUE";
		public const string LOADMOTOR_INERTIARATIO = "LOADMOTOR_INERTIARATIO";
		public const string SYSTEM_RANK = "SYSTEM_RANK";

		public const string FREQUENCY1 = "FREQUENCY1";
		public const string FREQUENCY2 = "FREQUENCY2";
		public const string FREQUENCY3 = "FREQUENCY3";
		public const string FREQUENCY4 = "FREQUENCY4";
		public const string FREQUENCY5 = "FREQUENCY5";		
		public const string FREQUENCY6 = "FREQUENCY6";

		public const string MOTORLINK = "MOTORLINK";
		public const string DRIVELINK = "DRIVELINK";

		/// <summary>
		/// This is a setter method for the SelectedID property
		/// </summary>
		///
		/// <remarks>
		/// This is an overloaded method implemeneted in the child classes. 
		/// The need for keeping it here is because we need a way to expose Pickable Interface.
		/// </remarks>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract bool SelectedID { get; set;}

		/// <summary>
		/// This is a getter method for the MotorPN property
		/// </summary>
		public abstract string MotorPN { get;}

		/// <summary>
		/// This is a getter method for the DrivePN property
		/// </summary>
		public abstract string DrivePN { get;}

		/// <summary>
		/// This is a getter method for the GearPN property
		/// </summary>
		public abstract string GearPN { get;}

		/// <summary>
		/// This is a setter method for the ContinuousCurveCollection property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract CurveCollection ContinuousCurveCollection{get;set;}

		/// <summary>
		/// This is a setter method for the PeakCurveCollection property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract CurveCollection PeakCurveCollection{get;set;}

		/// <summary>
		/// This is a setter method for the PeakPoint property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract Point PeakPoint{get;set;}

		/// <summary>
		/// This is a setter method for the ContinuousPoint property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract Point ContinuousPoint{set; get;}

		/// <summary>
		/// This is a setter method for the SelectedStatus property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract int SelectedStatus{get;set;}

		/// <summary>
		/// This is a setter method for the ParameterFailed property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract string ParameterFailed{get;set;}

		/// <summary>
		/// This is a setter method for the InertiaRatio property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract float InertiaRatio{set; get;}

		/// <summary>
		/// This is a setter method for the RuntimeRank property
		/// </summary>
		///
		/// <value>
		/// This is the input for the seter method
		/// </value>
		public abstract int RuntimeRank{set; get;}

		/// <summary>
		/// This is an abstract methood called by parent classes to initialize the parameters' default type.
		/// </summary>
		protected internal abstract void initializeParameters();

		/// <summary>
		/// This sets and returns parameter count
		/// </summary>
		public virtual int ParameterCount
		{
			get
			{
				return m_ParameterCount;
			}			
		}

		/// <summary>
		/// This sets and returns parameter enumerator
		/// </summary>
		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHash.Values.GetEnumerator();
			}			
		}

		public MotorSolution()
		{
			// initialize variables
			m_objHash = null;
			m_ParameterCount = 0;
			m_bID = false;
			// A load factor of 0.3 keeps the table sparse, trading memory for fewer collisions
			// among the roughly twenty keys.
			m_objHash = Hashtable.Synchronized( new Hashtable(19, (float)0.3) );
			//call the abstract initialize method to populate the MachineEntityDetails
			initializeParameters();
			// Taken after initialization, so it equals the number of parameters the subclass
			// defined.
			m_ParameterCount = m_objHash.Count;
		}

		//following set and get methods are public because they need to be exposed via MachineComponent

		public virtual float getFloatValue(string index)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				// Lookups by any key other than the provided constants fail here instead of
				// returning 0.
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return param.FloatValue;

		}
		public virtual string getStringValue(string index)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return param.StringValue;
		}
		public virtual float getSIValue(string index)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			// The stored value keeps the unit the user chose; conversion to SI happens only on
			// read, so calculations must use getSIValue.
			UnitConverter uc = new UnitConverter();
			 float value = uc.ConvertToSI(param.FloatValue, param.UnitID, param.UnitEntityID);
			return value;
		}
		public virtual int getUnitID(string index)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return param.UnitID;
		}

		public virtual void setFloatValue(string index, float value,int unitID)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			param.FloatValue = value;
			// Value and unit are set together; changing only one would make the stored number be
			// read in the wrong unit.
			param.UnitID = unitID;			
		}

		public virtual void setStringValue(string index, string strValue, int unitID)
		{
			Parameter param = (Parameter) m_objHash[index];
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			param.StringValue = strValue;
			param.UnitID = unitID;			
		}

		public virtual void setParameter(string index, Parameter objParameter)
		{
			// Unlike the setters above, this adds or replaces an entry with no check that the key
			// is known.
			m_objHash[index] = objParameter;
		}
	}
}
