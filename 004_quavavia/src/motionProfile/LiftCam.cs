using System;
using System.Collections;
using sellaro.exception;
using sellaro.motionprofile;
using sellaro.sizing;
using sellaro.units;

namespace quavavia.motionProfile
{
	[Serializable]
	public class LiftCam : MotionProfile, DBPersistent
	{
		// Constant fields 
		public const string CAM_TYPE = "CAM_TYPE";
		public const string POSITION_TYPE = "POSITION_TYPE";
		public const string NO_OF_SEGMENTS = "NO_OF_SEGMENTS";
		public const string CAM_START_SEGMENT = "CAM_START_SEGMENT";
		public const string CAM_END_SEGMENT = "CAM_END_SEGMENT";
		public const string CAM_PEAK_LOAD = "CAM_PEAK_LOAD";
		public const string THRUST_ARRAY = "THRUST_ARRAY";
		public const string DISTANCE_ARRAY = "DISTANCE_ARRAY";
		public const string CAM_VIEW = "CAM_VIEW";

		public const string LIFT_RMS_THRUST = "LIFT_RMS_THRUST";
		public const string LIFT_PEAK_THRUST = "LIFT_PEAK_THRUST";

		public virtual int ParameterCount
		{
			get
			{
				return m_objLiftCamHash.Count;
			}
			
		}

		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objLiftCamHash.Values.GetEnumerator();
			}
			
		}
		private Hashtable m_objLiftCamHash = null;
		//<summary>Constructor initializes the parameters.</summary>
		public LiftCam():base()
		{
	        // A load factor of 1.0 lets the table fill completely before it resizes, and the 11
	        // keys fit within the starting capacity of 17.
	        m_objLiftCamHash = new Hashtable(17, 1.0f);
            
			// initialize calls the virtual setParameter. An override in a subclass therefore runs
			// before the subclass constructor body has run.
			initialize();
		}
		private void  initialize()
		{
			Parameter param1 = new Parameter(CAM_TYPE, 0, "");
			Parameter param2 = new Parameter(POSITION_TYPE, 0, "");
			Parameter param3 = new Parameter(NO_OF_SEGMENTS, 3, "", 0.0f, 0, 0, false); 
			Parameter param4 = new Parameter(CAM_START_SEGMENT, 3, "", 0.0f, 0, 0, false);
			Parameter param5 = new Parameter(CAM_END_SEGMENT, 3, "", 0.0f, 0, 0, false);
			Parameter param6 = new Parameter(CAM_PEAK_LOAD, 2, "", 0.0f, 0, 0, false);
			Parameter paramThrustArray = new Parameter(THRUST_ARRAY, 1, "", 0.0f, 0, 0, false);
			Parameter paramDistanceArray = new Parameter(DISTANCE_ARRAY, 1, "", 0.0f, 0, 0, false);

			Parameter param7 = new Parameter(CAM_VIEW, 0, "");

			Parameter paramLiftRMS = new Parameter(LIFT_RMS_THRUST, 2, "", 0.0f, 0, 0, false);
			Parameter paramLiftPeak = new Parameter(LIFT_PEAK_THRUST, 2, "", 0.0f, 0, 0, false);
			setParameter(CAM_TYPE, param1);
			setParameter(POSITION_TYPE, param2);
			setParameter(NO_OF_SEGMENTS, param3);
			setParameter(CAM_START_SEGMENT, param4);
			setParameter(CAM_END_SEGMENT, param5);
			setParameter(CAM_PEAK_LOAD, param6);
			setParameter(THRUST_ARRAY, paramThrustArray);
			setParameter(DISTANCE_ARRAY, paramDistanceArray);

			setParameter(CAM_VIEW, param7);
			
			setParameter(LIFT_RMS_THRUST, paramLiftRMS);
			setParameter(LIFT_PEAK_THRUST, paramLiftPeak);
			// erase everything for garbage
			param1 = null;
			param2 = null;
			param3 = null;
			param4 = null;
			param5 = null;
			param6 = null;
			paramThrustArray = null;
			paramDistanceArray = null;
			param7 = null;
			paramLiftRMS = null;
			paramLiftPeak = null;
		}
		//<summary> returns the parameter by checking if the index is one of the constants fields, else throws an exception
		public virtual Parameter getParameter(System.String strKey)
		{
			// An unknown key, or a key stored with a null value, throws CollectionException
			// instead of returning null.
			Parameter parameter = (Parameter) m_objLiftCamHash[strKey];
			if((object) parameter == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			return parameter;
		}
		//<summary>Returns the UnitID for a parameter by checking if the String is one of the constant fields
		/// else throws an exception </summary>
		public virtual int getUnitID(System.String strKey)
		{
			Parameter parameter = (Parameter) m_objLiftCamHash[strKey];
			if((object) parameter == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			return parameter.UnitID;
		}
		/// <summary>
		/// Any key is accepted and an existing entry is overwritten. Storing null under a key makes
		/// the getters throw for that key later.
		/// </summary>
		public virtual void  setParameter(System.String strKeyOfParam, Parameter objParameter)
		{
			m_objLiftCamHash[strKeyOfParam] = objParameter;
		}
		//<summary> Returns the tableValue of the specified parameter key
		/// The required parameter is fetched by checking if the strKey is one 
		/// of the constant fields of LiftCam else it throws an exception</summary>
		public virtual float getFloatValue(System.String strKey)
		{
			Parameter objParameter = (Parameter) m_objLiftCamHash[strKey];
			if((System.Object) objParameter == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			return objParameter.FloatValue;
		}

		//<summary> Returns the parameter value in SI
		/// The required parameter is fetched by checking if the string index is one 
		/// of the constant fields of LiftCam else it throws an exception</summary>
		public virtual float getSIValue(System.String index)
		{
			Parameter parameter = (Parameter) m_objLiftCamHash[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			UnitConverter unitConverter = new UnitConverter();
			float floatValueInSI = unitConverter.ConvertToSI(parameter.FloatValue, parameter.UnitEntityID, parameter.UnitID);
			return floatValueInSI;
		}
		
		//<summary>Returns the string value of the specified parameter key
		/// The required parameter is fetched by checking if the strKey is one of the constant fields of
		/// LiftCam else it throws an exception</summary>
		public virtual System.String getStringValue(System.String strKey)
		{
			Parameter paramVal = (Parameter) m_objLiftCamHash[strKey];
			if((System.Object) paramVal == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			return paramVal.StringValue;
		}
		//<summary>Sets the float value of the specified parameter key
		/// The required parameter is fetched by checking if the strKey is one of the
		/// constant fields of LiftCam else it throws an exception </summary>
		public virtual void  setValue(System.String strKey, float fltval)
		{
			// The stored Parameter is changed in place, so callers that already hold a reference
			// from getParameter see the new value.
			Parameter paramVal = (Parameter) m_objLiftCamHash[strKey];
			if((System.Object) paramVal == null)
				throw new CollectionException("Invalid Key value. Please use constants as provided in the component class only");
			paramVal.FloatValue = fltval;
		}

		private System.String parseThrust(int iIndex)
		{
			System.String[] thrusts = getParameter(THRUST_ARRAY).StringValue.Split(',');
			System.String thrust = thrusts[iIndex];
			return thrust;
		}


		private System.String parseDistance(int iIndex)
		{
			System.String[] distances = getParameter(DISTANCE_ARRAY).StringValue.Split(',');
			System.String distance = distances[iIndex];
			return distance;
		}
		
		//<summary>Returns the thrust pertaining to a certain index</summary>
		public virtual float getThrust(int iIndex)
		{
			// The THRUST_ARRAY entry at the given index is parsed as one float with the current culture.
			// An empty string throws an exception.
			float thrust = 0.0f;
			System.String sThrust = parseThrust(iIndex);
			thrust = (float) System.Single.Parse(sThrust);
			return thrust;
		}

		//<summary>Returns the distance pertaining to a certain index</summary>
		public virtual float getDistance(int iIndex)
		{
			// The DISTANCE_ARRAY entry at the given index is parsed the same way as thrust, and an empty
			// string throws an exception.
			float distance = 0.0f;
			System.String sDistance = parseDistance(iIndex);
            distance = (float) System.Single.Parse(sDistance);
			return distance;
		}


        public virtual void setMotionParams(float fSegDistance, float fStartVelocity, 
                                             float fAccel, float fTotalTime, float fThrust, 
                                             float fLoad)
        {
        }
    }
}
