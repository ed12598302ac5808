using System;
using sellaro.units;
namespace sellaro.sizing
{
	
	/// <summary>This class encapsulates a generic mechanical component which inherits from DBPersistent
	/// so that it can be read from and written to a secondary storage.
	/// </summary>
	/// 
	/// <seealso cref="sellaro.sizing.DBPersistent">
	/// </seealso>
	abstract public class MechanicalComponent:DBPersistent
	{
		/// <summary>Indicates what parameters to set for the load in case it is a actuator.
		/// Value is 1.
		/// </summary>
		public int TYPE_ACTUATOR = 1;
		/// <summary>Indicates what parameters to set for the load in case it is a reducer.
		/// Value is 2.
		/// </summary>
		public int TYPE_REDUCER = 2;
		virtual public int ComponentMode
		{
			set
			{
				m_intComponentMode = value;
			}
			
		}
		/// <summary>
		/// Setting the input always discards earlier output and allocates a new output sized to the
		/// input count.
		/// </summary>
		virtual public Reflections InputReflections
		{
			set
			{
				m_inputReflections = value;
				int count = value.Count;
				m_finalReflections = new RotaryReflections(count);
				bInputReflectionsSet = true;
			}
			
		}
		virtual public RotaryReflections OutputReflections
		{
			get
			{
				return m_finalReflections;
			}
			
		}
		virtual public int ParameterCount
		{
			get
			{
				return m_ParameterCount;
			}
			
		}
		virtual public System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				// The order of the hashtable is unspecified, so parameters do not come back in the
				// order they were added.
				return m_objHash.Values.GetEnumerator();
			}
			
		}
		/// <summary> Get the validity of the input parameters. Indicates whether all the required parameters
		/// necessary for the performance of the calculations have been specified.
		/// </summary>
		/// <returns>   Epecifies whether the parameters have been defined or not.
		/// true - indicates that all the required parameters have been specified.
		/// false - indicates that all the required parameters have not been specified or there is an error.
		/// </returns>
		virtual public bool Valid
		{
			get
			{
				return false;
			}
			
		}
		public float PI;
		/// <summary>Gravitation constant</summary>
		public float GRAVITY;
		
		/// <summary>Property <code>inputReflections</code> represents the input reflections collection.</summary>
		protected internal Reflections m_inputReflections;
		/// <summary>Property <code>outputReflections</code> represents the output reflections collection.</summary>
		protected internal RotaryReflections m_finalReflections;
		/// <summary>Property <code>hmap</code> represents hashtable of actuator parameters.</summary>
		protected internal System.Collections.Hashtable m_objHash;
		private int m_intComponentMode = 0; //not used
		/// <summary>Property <code>iParamCount</code> represents count of actuator parameters</summary>
		protected internal int m_ParameterCount = 0;
		/// <summary>Property <code>bInputReflectionsSet</code> represents status of input reflections set</summary>
		private bool bInputReflectionsSet = false;
		
		/// <summary>Sets the default constants.</summary>
		private void  InitBlock()
		{
			PI = 3.141593f;
			GRAVITY = 9.81f;
		}
		
		/// <summary>Default constructor. Initializes the component parameters.</summary>
		public MechanicalComponent()
		{
			// This sets PI and GRAVITY before initializeParameters runs, so an override can use
			// them.
			InitBlock();
			// The low load factor of 0.3 keeps the table sparse, trading memory for fewer
			// collisions.
			m_objHash = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(15, 0.3f));
			// This is a virtual call from the base constructor, so the derived constructor body
			// and its field initializers have not run yet. The override must rely only on
			// m_objHash.
			initializeParameters();
			// Counted once here, so later calls to setParameter with new keys do not change
			// ParameterCount.
			m_ParameterCount = m_objHash.Count;
		}
		
		/// <summary>Computes initial segment velocities for each segment.</summary>
		protected internal abstract float computeInitial_Velocity(int index);
		/// <summary>Computes the segment final velocities.</summary>
		protected internal abstract float computeFinal_Velocity(int index);
		/// <summary>Computes the segment accelerations.</summary>
		protected internal abstract float computeAcceleration(int index);
		/// <summary>Computes the segment displacements.</summary>
		protected internal abstract float computeDisplacement(int index);
		/// <summary>Computes the segment average velocities.</summary>
		protected internal abstract float computeAverage_Velocity(int index);
		/// <summary>Computes the segment total inertias.</summary>
		protected internal abstract float computeTotal_Inertia(int index);
		/// <summary>Computes the segment thrust torques.</summary>
		protected internal abstract float computeThrust_Torque(int index);
		/// <summary>Computes the segment peak thrust torques.</summary>
		protected internal abstract float computePeak_Thrust_Torque(int index);
		/// <summary>Computes the segment RMS thrust torques.</summary>
		protected internal abstract float computeRMS_Thrust_Torque(int index);
		/// <summary>Computes the segment gravitaional torques.</summary>
		protected internal abstract float computeGravitational_Torque(int index);
		/// <summary>Computes the segment friction torques.</summary>
		protected internal abstract float computeFriction_Torque(int index);
		/// <summary>Computes the segment acceleration torques.</summary>
		protected internal abstract float computeAcceleration_Torque(int index);
		/// <summary>Computes the segment peak acceleration torques.</summary>
		protected internal abstract float computePeak_Acceleration_Torque(int index);
		/// <summary>Computes the segment RMS acceleration torques.</summary>
		protected internal abstract float computeRMS_Acceleration_Torque(int index);
		/// <summary>Computes the segment acceleration loss torques.</summary>
		protected internal abstract float computeAcceleration_Loss_Torque(int index);
		/// <summary>Computes the segment load loss torques.</summary>
		protected internal abstract float computeLoad_Loss_Torque(int index);
		/// <summary>Computes the segment peak total torque.</summary>
		protected internal abstract float computePeak_Total_Torque(int index);
		/// <summary>Computes the segment RMS total torque.</summary>
		protected internal abstract float computeRMS_Total_Torque(int index);
		/// <summary>Computes the segment Load Inertia.</summary>
		protected internal abstract float computeLoadInertia(int index);
		/// <summary>Computes the reducer efficiency factor.</summary>
		protected internal abstract void  computeEfficiencyFactor(int index);
		
		/// <summary> Get the definition status of the definition of parameters needed for computation.
		/// all the necessary parameters have been specified.
		/// </summary>
		public abstract bool isDefined();
		/// <summary> Computes the run torque, the sum of the thrust, friction and gravitational torques.
		/// </summary>
		/// <param name="Index">the reflection segment index
		/// </param>
		/// <returns> the run torque
		/// </returns>
		protected internal virtual float computeRun_Torque(int index)
		{
			// This reads the thrust, friction and gravitational torque values already written to
			// the output segment, so it must run after those are set.
			float flInitialRunTorque = 0;
			float fDataTemp1 = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.THRUST_TORQUE);
			float fDataTemp2 = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.FRICTION_TORQUE);
			float fDataTemp3 = m_finalReflections.items(index).getSIValue(sellaro.sizing.SegmentRotaryReflections.GRAVITATIONAL_TORQUE);
			flInitialRunTorque = fDataTemp1 + fDataTemp2 + fDataTemp3;
			return flInitialRunTorque;
		}
		/// <summary>Computes the output reflections for each segment of the input reflections.</summary>
		virtual public void  computeReflections()
		{
			// Without input reflections there is no output collection to fill.
			if (!bInputReflectionsSet)
			{
				//responsiblity to call setInputReflections has been given to the developers of the
				//Mechanical components.
				throw new sellaro.exception.SizingException("Please call setInputReflections() prior to computeReflections().");
			}
			//get the number of reflections provided by the user.
			int count = m_inputReflections.Count;
			//some calculations that need not be done in the segment loop.
			computeNonSegmentParameters();
			
            SegmentRotaryReflections objSRR;
            for (int i = 0; i < count; i++)
            {
                objSRR = new SegmentRotaryReflections();

                //add the segment to the final reflections vector.
			    m_finalReflections.setSegment(i, objSRR);
			    //intial values
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.JERK_PERCENTAGE, getJerkPercentage(i));
			    //Here SI stands for default display unit. All the below computations are not make the values absolute in Si
			    initializeCalculations(i);
			    //simple copy from the input segment
			    m_finalReflections.items(i).setSIValue(4, m_inputReflections.items(i).getSIValue(4));
			    //computations that have to be made for each of the segment.
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.INITIAL_VELOCITY, computeInitial_Velocity(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.FINAL_VELOCITY, computeFinal_Velocity(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION, computeAcceleration(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.DISPLACEMENT, computeDisplacement(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.AVERAGE_VELOCITY, computeAverage_Velocity(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.TOTAL_INERTIA, computeTotal_Inertia(i));
			    // call the computeEfficiencyFactor here explicitly so the other computations are
			    // available for comuting this factor.
			    computeEfficiencyFactor(i);
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.THRUST_TORQUE, computeThrust_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.PEAK_THRUST_TORQUE, computePeak_Thrust_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.RMS_THRUST_TORQUE, computeRMS_Thrust_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.GRAVITATIONAL_TORQUE, computeGravitational_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.FRICTION_TORQUE, computeFriction_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION_TORQUE, computeAcceleration_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE, computePeak_Acceleration_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.RMS_ACCELERATION_TORQUE, computeRMS_Acceleration_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE, computeAcceleration_Loss_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.LOAD_LOSS_TORQUE, computeLoad_Loss_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.PEAK_TOTAL_TORQUE, computePeak_Total_Torque(i));
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.RMS_TOTAL_TORQUE, computeRMS_Total_Torque(i));
			    // This comes last because it sums thrust, friction and gravitational values
			    // already stored for this segment.
			    m_finalReflections.items(i).setSIValue(sellaro.sizing.SegmentRotaryReflections.RUN_TORQUE, computeRun_Torque(i));
			    //called so that the implemtation class can call some methods the needed finalization
			    //it is neesary that the segment has the following set for this function to use.
			    finalizeCalculations(i);
                objSRR = null;
			}
			//missing computations at non-segment level
			m_finalReflections.computeTorques();
		}
		
		/// <summary>Initializes all parameters needed for running the calculations.</summary>
		protected internal abstract void  computeNonSegmentParameters();
		/// <summary>Initializes the calculations.</summary>
		protected internal abstract void  initializeCalculations(int index);
		/// <summary>Finalizes the calculations.</summary>
		protected internal abstract void  finalizeCalculations(int index);
		/// <summary>Populates the hashtable with the component parameters.</summary>
		protected internal abstract void  initializeParameters();
		/// <summary> Gets the string value of a particular load parameter.</summary>
		public virtual System.String getStringValue(System.String index)
		{
			Parameter objParameter = (Parameter) m_objHash[index];
			if (objParameter == null)
			{
				throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return objParameter.StringValue;
		}
		/// <summary> Gets the numerical float value of a particular actuator/reducer parameter.
		/// </summary>
		virtual public float getValue(System.String index)
		{
			Parameter objParameter = (Parameter) m_objHash[index];
			if (objParameter == null)
			{
				throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return objParameter.FloatValue;
		}
		
		/// <summary> Gets the numerical float value of a particular load parameter in default units.</summary>
		virtual public float getSIValue(System.String index)
		{
			// The conversion to standard units runs on every read; the stored value keeps the unit
			// it was entered in.
			Parameter objParameter = (Parameter) m_objHash[index];
			if (objParameter == null)
			{
				throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			UnitConverter objConv = new UnitConverter();
			float fData = objConv.ConvertToSI(objParameter.FloatValue, objParameter.UnitEntityID, objParameter.UnitID);
			return fData;
		}
		
		/// <summary> Gets the unit id of a particular load parameter.</summary>
		virtual public int getUnitID(System.String index)
		{
			Parameter objParameter = (Parameter) m_objHash[index];
			if (objParameter == null)
			{
				throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return objParameter.UnitID;
		}
		
		/// <summary> Gets the entity id of a particular actuator/reducer parameter. An entity id represents a measuring parameter listed below with value and comment.
		/// 
		/// // Entity ID    Description
		/// 
		/// <code>UNIT_TYPE_LINEAR_DISTANCE = 1;</code> Entity represents Linear Distance
		/// <code>UNIT_TYPE_ANGULAR_DISTANCE = 2;</code> Entity represents Angular Distance
		/// <code>UNIT_TYPE_VELOCITY = 3;</code> Entity represents Velocity
		/// <code>UNIT_TYPE_ANGULAR_VELOCITY = 4;</code> Entity represents Angular Velocity
		/// <code>UNIT_TYPE_ACCELERATION = 5;</code> Entity represents Acceleration
		/// <code> UNIT_TYPE_ANGULAR_ACCELERATION = 6;</code> Entity represents Angular Acceleration
		/// <code>UNIT_TYPE_TIME = 7;</code> Entity represents Time
		/// <code>UNIT_TYPE_MASS = 8;</code>  Entity represents Mass
		/// <code>UNIT_TYPE_FORCE = 9;</code>   Entity represents Force
		/// <code>UNIT_TYPE_TORQUE = 10;</code> Entity represents Torque
		/// <code>UNIT_TYPE_ROTOR_INERTIA = 11;</code> Entity represents Rotor Inertia
		/// <code>UNIT_TYPE_POWER = 12;</code> Entity represents Power
		/// <code>UNIT_TYPE_TEMPERATURE = 13;</code> Entity represents Temperature
		/// <code>UNIT_TYPE_TORQUE_CONSTANT = 14;</code> Entity represents Torque Constant
		/// <code>UNIT_TYPE_DAMPING_CONSTANT = 15;</code>  Entity represents Damping Constant
		/// <code>UNIT_TYPE_THERMAL_RESISTANCE = 16;</code> Entity represents Thermal Resistance
		/// <code>UNIT_TYPE_RESISTANCE = 17;</code> Entity represents Resistance
		/// <code>UNIT_TYPE_INDUCTANCE = 18;</code> Entity represents Inductance
		/// <code>UNIT_TYPE_CURRENT = 19;</code>  Entity represents Current
		/// <code>UNIT_TYPE_TEMPERATURE_COEFFICIENT = 20;</code>  Entity represents temperature Coefficient
		/// <code>UNIT_TYPE_CAPACITANCE = 21;</code> Entity represents Capacitance
		/// <code>UNIT_TYPE_VOLTAGE = 22;</code> Entity represents Voltage
		/// <code>UNIT_TYPE_DENSITY = 23;</code> Entity represents Density
		/// <code>UNIT_TYPE_ROLLOFF = 24;</code> Entity represents Rolloff
		/// <code>UNIT_TYPE_MAGNET_TEMP_COEFFICIENT = 25;</code> Entity represents Magnet Temperature Coefficient
		/// <code>UNIT_TYPE_PITCH = 26;</code>    Entity represents Pitch
		/// <code>UNIT_TYPE_INCLINATION = 27;</code> Entity represents Inclination
		/// <code> UNIT_TYPE_FORCE_CONSTANT = 28;</code>  Entity represents Force Constant
		/// <code> UNIT_TYPE_ROTARY_RATIO = 29;</code> Entity represents Rotary Ratio
		/// <code>UNIT_TYPE_LINEAR_RATIO = 30;</code> Entity represents Linear Ratio
		/// <code>UNIT_TYPE_NO_UNIT = 999;</code>  Entity represents No Unit
		/// </summary>
		virtual public int getEntityID(System.String index)
		{
			Parameter objParameter = (Parameter) m_objHash[index];
			if (objParameter == null)
			{
				throw new sellaro.exception.CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return objParameter.UnitEntityID;
		}
		
		/// <summary> Sets the value of a parameter to alreay available parameter.
		/// The purpose of this method is for specially efficiency conscious clients to not create
		/// the Actuator/Reducer every time to modify a parameter.
		/// </summary>
		virtual public void  setValue(System.String index, float value, int unitID)
		{
			//retrieve the parameter with the index.
			Parameter objParameter = (Parameter) m_objHash[index];
			//modify the value.
			objParameter.FloatValue = value;
			objParameter.UnitID = unitID;
		}
		
		/// <summary> Sets the value of a parameter to alreay available parameter.
		/// The purpose of this method is the intended to be a convinience method which enables the user to set the
		/// parameter value directly in the default unit (SI).
		/// </summary>
		virtual public void  setSIValue(System.String index, float value, int unitID)
		{
			//retrieve the parameter with the index.
			Parameter objParameter = (Parameter) m_objHash[index];
			UnitConverter objConv = new UnitConverter();
			value = objConv.ConvertFromSI(value, objParameter.UnitEntityID, unitID);
			//modify the value.
			objParameter.FloatValue = value;
			objParameter.UnitID = unitID;
		}
		/// <summary> Sets the parameter value with a new Parameter object.
		/// The purpose of this method is to provide an efficient mean whereby a user, would like to create his own parameter
		/// and set into the mechanical component. This method also would avoid the unnecessary book keeping of display strings
		/// and strings entered etc.
		/// </summary>
		virtual public void  setParameter(System.String index, Parameter objParameter)
		{
			m_objHash[index] = objParameter;
		}
		
		/// <summary> Gets the jerk percentage of the segment at the given index.
		/// </summary>
		protected internal virtual float getJerkPercentage(int index)
		{
			// The default is no jerk; a subclass can override it per segment.
			return 0;
		}
	}
}
