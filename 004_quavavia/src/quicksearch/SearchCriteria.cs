using System;
using System.Collections;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;

namespace quavavia.quicksearch
{

	/// <summary> SearchCriteria holds all the search paameters
	/// 
	/// </summary>

	public class SearchCriteria : DBPersistent
	{
		// constant fields 
		public const string PEAK_TORQUE = "PEAK_TORQUE";
		public const string PEAK_TORQUE_SPEED = "PEAK_TORQUE_SPEED";
		public const string CONT_TORQUE = "CONT_TORQUE";
		public const string CONT_TORQUE_SPEED = "CONT_TORQUE_SPEED";
		public const string MAX_SPEED = "MAX_SPEED";
		public const string ROTOR_INERTIA = "ROTOR_INERTIA";
		public const string AMP_FAMILY = "AMP_FAMILY";
		public const string MOTOR_FAMILY = "MOTOR_FAMILY";
        public const string VOLTAGE = "VOLTAGE";
		public const string WITH_BRAKE = "WITH_BRAKE";
		public const string MOTOR_MODEL = "MOTOR_MODEL";
		public const string AMP_MODEL = "AMP_MODEL";
		public const string AMP_FAMILY_TEXT = "AMP_FAMILY_TEXT";
		public const string MOTOR_FAMILY_TEXT = "MOTOR_FAMILY_TEXT";
        public const string VOLTAGE_TEXT = "VOLTAGE_TEXT";
		public const string MOTOR_MODEL_TEXT = "MOTOR_MODEL_TEXT";
		public const string AMP_MODEL_TEXT = "AMP_MODEL_TEXT";
		//For revisit solution results
		public const string RESULTS_SORTORDER = "RESULTS_SORTORDER";
		public const string RESULTS_SORTFIELD = "RESULTS_SORTFIELD";
		public const string RESULTS_VIEWMODE = "RESULTS_VIEWMODE";
		//Added for current usage functionality
		public const string CURRENT_MOTOR_MODEL = "CURRENT_MOTOR_MODEL";
		public const string CURRENT_AMP_MODEL = "CURRENT_AMP_MODEL";
		public const string CURRENT_SYSVOLTAGE = "CURRENT_SYSVOLTAGE";
		/// <summary> Private data that holds parameter objects.
		/// </summary>
		protected Hashtable m_objHashSelectorParameters;

		//SOME HOUSE KEEPING

		public virtual IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHashSelectorParameters.Values.GetEnumerator();
			}
			
		}

		public virtual int ParameterCount
		{
			get
			{
				return m_objHashSelectorParameters.Count;
			}
			
		}
		

		//<summary>Constructor initializes the parameters.</summary>
		public SearchCriteria()
		{
            // The table is wrapped with Hashtable.Synchronized so that calls from different
            // threads share one guarded table. The capacity of 18 is only a starting size, and the
            // table grows to hold the 23 keys added below.
            m_objHashSelectorParameters = Hashtable.Synchronized(new Hashtable(18));
			initializeParameters();
		}
		public virtual void  setParameter(System.String index, Parameter objParameter)
		{
			// If the table is missing, it is recreated before storing. Storing under an existing
			// key replaces the old Parameter without any check.
			if (m_objHashSelectorParameters == null)
                m_objHashSelectorParameters = Hashtable.Synchronized(new Hashtable(18));
			m_objHashSelectorParameters[index] = objParameter;
		}
		//<summary>Returns the selected parameter by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual Parameter getParameter(System.String index)
		{
			// A Hashtable lookup of an unknown key returns null, and that null is turned into a
			// CollectionException here. A key that holds a null value throws the same way.
			Parameter parameter = (Parameter) m_objHashSelectorParameters[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value - " + index + "! Please use constants as provided in the component class only");
			return parameter;
		}
		//<summary>Returns the selected parameter by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual float getFloatValue(System.String index)
		{
			Parameter parameter = (Parameter) m_objHashSelectorParameters[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value - " + index + "! Please use constants as provided in the component class only");
			return parameter.FloatValue;
		}

	    public virtual int getCurrentUnitID(System.String index)
		{
			Parameter parameter = (Parameter) m_objHashSelectorParameters[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value - " + index + "! Please use constants as provided in the component class only");
			return parameter.UnitID;
		}
		//<summary>Returns the selected parameter by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual float getSIValue(System.String index)
		{
			// The conversion uses the unit entity and unit ID carried by the parameter itself, so
			// the SI result follows whatever unit was last set on it.
			Parameter parameter = (Parameter) m_objHashSelectorParameters[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			UnitConverter unitConverter = new UnitConverter();
			float floatValueInSI = unitConverter.ConvertToSI(parameter.FloatValue, parameter.UnitEntityID, parameter.UnitID);
			return floatValueInSI;
		}
		//<summary>Returns the selected parameter by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual System.String getStringValue(System.String index)
		{
			Parameter parameter = (Parameter) m_objHashSelectorParameters[index];
			if ((System.Object) parameter == null)
				throw new CollectionException("Invalid index value - " + index + "! Please use constants as provided in the component class only");
			return parameter.StringValue;
		}
		//<summary>Returns the selected parameter value as int  by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual int getFloatValueAsInt(System.String index)
		{
			// The cast truncates toward zero, so 2.9 gives 2 and -2.9 gives -2.
			return (int) getFloatValue(index);
		}
		//<summary>Returns the selected parameter value as string by checking if the string is one of the constant fields
		/// else throws a runtime exception </summary>
		public virtual System.String getFloatValueAsString(System.String index)
		{
			// Convert.ToString formats with the current culture, so the decimal separator depends
			// on the machine settings.
			return Convert.ToString(getFloatValue(index));
		}
		public virtual float getTolerance(System.String index)
		{
			// Single.Parse reads the string value with the current culture. An empty or
			// non-numeric string throws FormatException, and a null string throws
			// ArgumentNullException.
			System.String stringValue = getStringValue(index);
			return (float) System.Single.Parse(stringValue);
		}
		protected virtual void  initializeParameters()
		{


			// Every parameter is named with its own constant, and only the keys stored below are
			// accepted by the getters.
			Parameter peakTorqueParam = new Parameter(PEAK_TORQUE, 2, "10", 0f, 0, 0, true);
			Parameter peakTorqueSpeedParam = new Parameter(PEAK_TORQUE_SPEED, 2, "10", 0f, 0, 0, true);
			Parameter contTorqueParam = new Parameter(CONT_TORQUE, 2, "10", 0f, 0, 0, true);
			Parameter contTorqueSpeedParam = new Parameter(CONT_TORQUE_SPEED, 2, "10", 0f, 0, 0, true);
			Parameter maxSpeedParam = new Parameter(MAX_SPEED, 2, "10", 0f, 0, 0, true);
			Parameter rotorInertiaParam = new Parameter(ROTOR_INERTIA, 2, "10", 0f, 0, 0, true);
			Parameter ampFamilyParam = new Parameter(AMP_FAMILY, 1, "", 0f, 0, 0, true);
			Parameter motorFamilyParam = new Parameter(MOTOR_FAMILY, 1, "", 0f, 0, 0, true);
			Parameter maxVoltageParam = new Parameter(VOLTAGE, 1, "", 0f, 0, 0, true);
			Parameter withBrakeParam = new Parameter(WITH_BRAKE, 1, "", 0f, 0, 0, true);
			Parameter motorModelParam = new Parameter(MOTOR_MODEL, 1, "", 0f, 0, 0, true);
			Parameter ampModelParam = new Parameter(AMP_MODEL, 1, "", 0f, 0, 0, true);
			// For results Page
			Parameter resultSortOrderParam = new Parameter(RESULTS_SORTORDER, 1, "", 0f, 0, 0, true);
			Parameter resultSortFieldParam = new Parameter(RESULTS_SORTFIELD, 1, "", 0f, 0, 0, true);
			Parameter resultViewModeParam = new Parameter(RESULTS_VIEWMODE, 1, "", 0f, 0, 0, true);
			//For Current Usage limit
			Parameter currentSysVoltageParam = new Parameter(CURRENT_SYSVOLTAGE, 1, "", 0f, 0, 0, true);
			Parameter currentAmpModelParam = new Parameter(CURRENT_AMP_MODEL, 1, "", 0f, 0, 0, true);
			Parameter currentMotorModelParam = new Parameter(CURRENT_MOTOR_MODEL, 1, "", 0f, 0, 0, true);
			Parameter ampFamilyText = new Parameter(AMP_FAMILY_TEXT, 1, "", 0f, 0, 0, true);
			Parameter motorFamilyText = new Parameter(MOTOR_FAMILY_TEXT, 1, "", 0f, 0, 0, true);
			Parameter maxVoltageText = new Parameter(VOLTAGE_TEXT, 1, "", 0f, 0, 0, true);
			Parameter motorModelText = new Parameter(MOTOR_MODEL_TEXT, 1, "", 0f, 0, 0, true);
			Parameter ampModelText = new Parameter(AMP_MODEL_TEXT, 1, "", 0f, 0, 0, true);



			// set the above parameters in the Hashset
			m_objHashSelectorParameters[PEAK_TORQUE] = peakTorqueParam;
			m_objHashSelectorParameters[PEAK_TORQUE_SPEED] = peakTorqueSpeedParam;
			m_objHashSelectorParameters[CONT_TORQUE] = contTorqueParam;
			m_objHashSelectorParameters[CONT_TORQUE_SPEED] = contTorqueSpeedParam;
			m_objHashSelectorParameters[MAX_SPEED] = maxSpeedParam;
			m_objHashSelectorParameters[ROTOR_INERTIA] = rotorInertiaParam;
			m_objHashSelectorParameters[AMP_FAMILY] = ampFamilyParam;
			m_objHashSelectorParameters[MOTOR_FAMILY] = motorFamilyParam;
			m_objHashSelectorParameters[VOLTAGE] = maxVoltageParam;
			m_objHashSelectorParameters[WITH_BRAKE] = withBrakeParam;
			m_objHashSelectorParameters[MOTOR_MODEL] = motorModelParam;
			m_objHashSelectorParameters[AMP_MODEL] = ampModelParam;
			m_objHashSelectorParameters[RESULTS_SORTORDER] = resultSortOrderParam;
			m_objHashSelectorParameters[RESULTS_SORTFIELD] = resultSortFieldParam;
			m_objHashSelectorParameters[RESULTS_VIEWMODE] = resultViewModeParam;
			m_objHashSelectorParameters[CURRENT_SYSVOLTAGE] = currentSysVoltageParam;
			m_objHashSelectorParameters[CURRENT_AMP_MODEL] = currentAmpModelParam;
			m_objHashSelectorParameters[CURRENT_MOTOR_MODEL] = currentMotorModelParam;
			m_objHashSelectorParameters[AMP_FAMILY_TEXT] = ampFamilyText;
			m_objHashSelectorParameters[MOTOR_FAMILY_TEXT] = motorFamilyText;
			m_objHashSelectorParameters[VOLTAGE_TEXT] = maxVoltageText;
			m_objHashSelectorParameters[MOTOR_MODEL_TEXT] = motorModelText;
			m_objHashSelectorParameters[AMP_MODEL_TEXT] = ampModelText;
			// erase everything for Garbage
			peakTorqueParam = null;
			peakTorqueSpeedParam = null;
			contTorqueParam = null;
			contTorqueSpeedParam = null;
			maxSpeedParam = null;
			rotorInertiaParam = null;
			ampFamilyParam = null;
			motorFamilyParam = null;
			maxVoltageParam = null;
			withBrakeParam = null;
			motorModelParam = null;
			ampModelParam = null;
			resultSortFieldParam = null;
			resultViewModeParam = null;
			currentSysVoltageParam = null;
			currentAmpModelParam = null;
			currentMotorModelParam = null;
			ampFamilyText = null;
			motorFamilyText = null;
			maxVoltageText = null;
			motorModelText = null;
			ampModelText = null;
		}
	}
}
