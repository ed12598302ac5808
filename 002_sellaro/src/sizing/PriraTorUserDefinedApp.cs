/*
 * Keeps a user-defined motor and drive setup as a table of Parameter objects keyed by this class's
 * string constants. The constructor makes a synchronized Hashtable and fills it with one default
 * entry per constant, 26 in all, and callers then read or replace entries by key. getParameter
 * returns the stored object, while getSIValue converts its float value through UnitConverter; both
 * throw CollectionException for an unknown key. The enumerator and the count read the same table,
 * so they also reflect any key added later through setParameter.
 */
using System.Collections;
using CollectionException = sellaro.exception.CollectionException;
using UnitConverter = sellaro.units.UnitConverter;
using UnitSelection = sellaro.units.UnitSelection;
namespace sellaro.sizing
{
	/// <summary> The PriraTorUserDefinedApp is a class that holds all the user defined
	/// application related data for a project .
	/// </summary>
	public class PriraTorUserDefinedApp:DBPersistent
	{
		/// <summary>
		/// Each constant is both the hashtable key and the name given to its Parameter. Lookups
		/// succeed only with these exact strings, compared by value.
		/// </summary>
		public const string MOTOR_NAME = "MOTOR_NAME";
		public const string MOTOR_CONTINUOUS_CURRENT = "MOTOR_CONTINUOUS_CURRENT";
		public const string MOTOR_PEAK_CURRENT = "MOTOR_PEAK_CURRENT";
		public const string MAX_SPEED = "MAX_SPEED";
		public const string MOTOR_INERTIA = "MOTOR_INERTIA";
		
		public const string DRIVE_NAME = "DRIVE_NAME";
		public const string DRIVE_SIZE = "DRIVE_SIZE";
		public const string DRIVE_CONTINUOUS_CURRENT = "DRIVE_CONTINUOUS_CURRENT";
		public const string DRIVE_PEAK_CURRENT = "DRIVE_PEAK_CURRENT";
		
		/// <summary>
		/// These are four continuous torque and speed pairs numbered 1 to 4; in
		/// initializeParameters each torque entry gets unit number 10 and each speed entry gets 4.
		/// </summary>
		public const string CONTINUOUS_TORQUE1 = "CONTINUOUS_TORQUE1";
		public const string CONTINUOUS_SPEED1 = "CONTINUOUS_SPEED1";
		public const string CONTINUOUS_TORQUE2 = "CONTINUOUS_TORQUE2";
		public const string CONTINUOUS_SPEED2 = "CONTINUOUS_SPEED2";
		public const string CONTINUOUS_TORQUE3 = "CONTINUOUS_TORQUE3";
		public const string CONTINUOUS_SPEED3 = "CONTINUOUS_SPEED3";
		public const string CONTINUOUS_TORQUE4 = "CONTINUOUS_TORQUE4";
		public const string CONTINUOUS_SPEED4 = "CONTINUOUS_SPEED4";
		
		/// <summary>
		/// The peak pairs mirror the continuous ones and use the same unit numbers for torque and
		/// for speed.
		/// </summary>
		public const string PEAK_TORQUE1 = "PEAK_TORQUE1";
		public const string PEAK_SPEED1 = "PEAK_SPEED1";
		public const string PEAK_TORQUE2 = "PEAK_TORQUE2";
		public const string PEAK_SPEED2 = "PEAK_SPEED2";
		public const string PEAK_TORQUE3 = "PEAK_TORQUE3";
		public const string PEAK_SPEED3 = "PEAK_SPEED3";
		public const string PEAK_TORQUE4 = "PEAK_TORQUE4";
		public const string PEAK_SPEED4 = "PEAK_SPEED4";
		
		/// <summary>
		/// DRIVE_FREQ is the only entry built with 20 rather than 0 as its fourth Parameter
		/// argument.
		/// </summary>
		public const string DRIVE_FREQ = "DRIVE_FREQ";
		
		/// <summary>The Hastable that holds all the parameters of an UserDefined Application </summary>
		/// <seealso cref="Parameter">
		/// </seealso>
        protected internal System.Collections.Hashtable m_objHashSelectorParameters;
		
		/// <summary>
		/// Yields only the Parameter objects, not their keys, in the Hashtable's own order, which
		/// does not follow the order of the constants.
		/// </summary>
		public virtual System.Collections.IEnumerator ParameterEnumerator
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
				// Counts the live entries: 26 after construction, plus one for each new key later
				// given to setParameter.
				return m_objHashSelectorParameters.Count;
			}
			
		}
		
		public PriraTorUserDefinedApp()
		{
			// A capacity of 26 matches the number of entries initializeParameters adds, so the
			// table does not need to grow during setup.
			m_objHashSelectorParameters = Hashtable.Synchronized(new System.Collections.Hashtable(26));
			// The table must exist before this call, because the method writes into it. Since the
			// call is virtual, a subclass override runs here, before that subclass's constructor
			// body.
			initializeParameters();
		}
		
		
		/// <summary>This method is used to replace the {@link Parameter} at the specified
		/// index. </summary>
		/// <param name="index">The parameter name, one of the constants of this class
		/// @
		/// </param>
		/// <param name="objParameter">The {@link Parameter} object to be set
		/// </param>
		
		public virtual void  setParameter(string index, Parameter objParameter)
		{
			// The table is recreated only when it is null.
			if (m_objHashSelectorParameters == null)
			{
                m_objHashSelectorParameters = Hashtable.Synchronized(new Hashtable(25));
			}
			// Any key and any value, including null, is stored. An existing key has its Parameter
			// replaced, while an unknown key is added and raises ParameterCount. A null value
			// later looks absent to getParameter and getSIValue, which then throw
			// CollectionException.
			m_objHashSelectorParameters[index] = objParameter;
		}
		
		/// <summary> This method returns the {@link Parameter} which exists at the specified
		/// index. </summary>
		/// <param name="index">The parameter name, one of the constants of this class
		/// @
		/// </param>
		/// <returns> {@link Parameter}  found at the index
		/// </returns>
		public virtual Parameter getParameter(string index)
		{
			// Hashtable returns null for a missing key, so that null is what marks an unknown name
			// here. A null key instead makes the Hashtable throw ArgumentNullException before this
			// check.
			Parameter objParameter = (Parameter) m_objHashSelectorParameters[index];
			if (objParameter == null)
			{
				// Unlike getSIValue, this message names the failing key; for example, key MAX_SPED
				// gives "Invalid index value - MAX_SPED! Please use constants ...".
				throw new CollectionException(new System.Text.StringBuilder("Invalid index value - ").Append(index).Append("! Please use constants as provided in the component class only").ToString());
			}
			
			// The stored object itself is returned, so any change the caller makes to it changes
			// this application's data.
			return objParameter;
		}
		
		
		/// <summary> This method returns the paramter value in SI Units.Used
		/// for physical quantities.
		/// </summary>
		/// <param name="index">The parameter name, one of the constants of this class
		/// @
		/// </param>
		/// <returns> float
		/// </returns>
		public virtual float getSIValue(string index)
		{
			Parameter objParameter = (Parameter) m_objHashSelectorParameters[index];
			
			if (objParameter == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			
			// A new UnitConverter is made on every call, and nothing is cached between calls.
			UnitConverter objConv = new UnitConverter();
            // The float value, UnitEntityID and UnitID are passed by value, so converting leaves
            // the stored Parameter with its entered value and unit.
            float fltSiValue = objConv.ConvertToSI(objParameter.FloatValue, objParameter.UnitEntityID, objParameter.UnitID);
			
			return fltSiValue;
		}
		
		/// <summary>This function is used to initialize the user defined application's
		/// parameters. </summary>
		protected internal virtual void  initializeParameters()
		{
			// The three text entries (MOTOR_NAME, DRIVE_SIZE, DRIVE_NAME) pass 1, a text default,
			// zeros for the unit arguments and true. Every numeric entry passes 2, "0.0", a unit
			// number and false.
			Parameter objMotorName = new Parameter(MOTOR_NAME, 1, "USER_DEFINED", 0, 0, 0, true);
            // For numeric entries, the same number goes to UnitSelection.getDefaultUnitID and
            // again as the next argument, so the two stay paired and should be changed together.
            // Both current entries use 19.
            Parameter objMotorContinousCurrent = new Parameter(MOTOR_CONTINUOUS_CURRENT, 2, "0.0", 0, UnitSelection.getDefaultUnitID(19), 19, false);
            Parameter objMotorPeakCurrent = new Parameter(MOTOR_PEAK_CURRENT, 2, "0.0", 0, UnitSelection.getDefaultUnitID(19), 19, false);
			
			
			// The local named objDriveName is built with the DRIVE_SIZE name and stored under
			// DRIVE_SIZE, and objDriveSize is built with DRIVE_NAME and stored under DRIVE_NAME.
			// Each key therefore holds the Parameter that carries that key's name.
			Parameter objDriveName = new Parameter(DRIVE_SIZE, 1, "Eb/i-202", 0, 0, 0, true);
            Parameter objMaxSpeed = new Parameter(MAX_SPEED, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objMotorInertia = new Parameter(MOTOR_INERTIA, 2, "0.0", 0, UnitSelection.getDefaultUnitID(11), 11, false);
			
			Parameter objDriveSize = new Parameter(DRIVE_NAME, 1, "Epsilon", 0, 0, 0, true);
            Parameter objDriveCont = new Parameter(DRIVE_CONTINUOUS_CURRENT, 2, "0.0", 0, UnitSelection.getDefaultUnitID(19), 19, false);
            Parameter objDrivePeak = new Parameter(DRIVE_PEAK_CURRENT, 2, "0.0", 0, UnitSelection.getDefaultUnitID(19), 19, false);
			
            Parameter objContTorque1 = new Parameter(CONTINUOUS_TORQUE1, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objContSpeed1 = new Parameter(CONTINUOUS_SPEED1, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objContTorque2 = new Parameter(CONTINUOUS_TORQUE2, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objContSpeed2 = new Parameter(CONTINUOUS_SPEED2, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objContTorque3 = new Parameter(CONTINUOUS_TORQUE3, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objContSpeed3 = new Parameter(CONTINUOUS_SPEED3, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objContTorque4 = new Parameter(CONTINUOUS_TORQUE4, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objContSpeed4 = new Parameter(CONTINUOUS_SPEED4, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
			
            Parameter objPeakTorque1 = new Parameter(PEAK_TORQUE1, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objPeakSpeed1 = new Parameter(PEAK_SPEED1, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objPeakTorque2 = new Parameter(PEAK_TORQUE2, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objPeakSpeed2 = new Parameter(PEAK_SPEED2, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objPeakTorque3 = new Parameter(PEAK_TORQUE3, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objPeakSpeed3 = new Parameter(PEAK_SPEED3, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
            Parameter objPeakTorque4 = new Parameter(PEAK_TORQUE4, 2, "0.0", 0, UnitSelection.getDefaultUnitID(10), 10, false);
            Parameter objPeakSpeed4 = new Parameter(PEAK_SPEED4, 2, "0.0", 0, UnitSelection.getDefaultUnitID(4), 4, false);
			
			Parameter objDriveFreq = new Parameter(DRIVE_FREQ, 2, "0.0", 20, UnitSelection.getDefaultUnitID(999), 999, false);
			
			// Each entry is stored under the constant it was built with, and getParameter finds
			// entries only through these keys. The insertion order here has no effect on the
			// enumeration order.
			m_objHashSelectorParameters[MOTOR_NAME] = objMotorName;
			
			m_objHashSelectorParameters[MOTOR_CONTINUOUS_CURRENT] = objMotorContinousCurrent;
			
			m_objHashSelectorParameters[MOTOR_PEAK_CURRENT] = objMotorPeakCurrent;
			
			
			m_objHashSelectorParameters[DRIVE_SIZE] = objDriveName;
			
			m_objHashSelectorParameters[MAX_SPEED] = objMaxSpeed;
			
			m_objHashSelectorParameters[MOTOR_INERTIA] = objMotorInertia;
			
			
			m_objHashSelectorParameters[DRIVE_NAME] = objDriveSize;
			m_objHashSelectorParameters[DRIVE_CONTINUOUS_CURRENT] = objDriveCont;
			
			m_objHashSelectorParameters[DRIVE_PEAK_CURRENT] = objDrivePeak;
			
			
			m_objHashSelectorParameters[CONTINUOUS_TORQUE1] = objContTorque1;
			m_objHashSelectorParameters[CONTINUOUS_SPEED1] = objContSpeed1;
			m_objHashSelectorParameters[CONTINUOUS_TORQUE2] = objContTorque2;
			m_objHashSelectorParameters[CONTINUOUS_SPEED2] = objContSpeed2;
			m_objHashSelectorParameters[CONTINUOUS_TORQUE3] = objContTorque3;
			m_objHashSelectorParameters[CONTINUOUS_SPEED3] = objContSpeed3;
			m_objHashSelectorParameters[CONTINUOUS_TORQUE4] = objContTorque4;
			m_objHashSelectorParameters[CONTINUOUS_SPEED4] = objContSpeed4;
			
			
			m_objHashSelectorParameters[PEAK_TORQUE1] = objPeakTorque1;
			m_objHashSelectorParameters[PEAK_SPEED1] = objPeakSpeed1;
			m_objHashSelectorParameters[PEAK_TORQUE2] = objPeakTorque2;
			m_objHashSelectorParameters[PEAK_SPEED2] = objPeakSpeed2;
			m_objHashSelectorParameters[PEAK_TORQUE3] = objPeakTorque3;
			m_objHashSelectorParameters[PEAK_SPEED3] = objPeakSpeed3;
			m_objHashSelectorParameters[PEAK_TORQUE4] = objPeakTorque4;
			m_objHashSelectorParameters[PEAK_SPEED4] = objPeakSpeed4;
			
			m_objHashSelectorParameters[DRIVE_FREQ] = objDriveFreq;
			
			// Clearing the locals does not touch the stored entries, because the table holds its
			// own references to every Parameter.
			objMotorName = null;
			objMotorContinousCurrent = null;
			objMotorPeakCurrent = null;
			
			objDriveName = null;
			objMaxSpeed = null;
			objMotorInertia = null;
			
			objDriveSize = null;
			objDriveCont = null;
			objDrivePeak = null;
			
			objContTorque1 = null;
			objContSpeed1 = null;
			objContTorque2 = null;
			objContSpeed2 = null;
			objContTorque3 = null;
			objContSpeed3 = null;
			objContTorque4 = null;
			objContSpeed4 = null;
			
			objPeakTorque1 = null;
			objPeakSpeed1 = null;
			objPeakTorque2 = null;
			objPeakSpeed2 = null;
			objPeakTorque3 = null;
			objPeakSpeed3 = null;
			objPeakTorque4 = null;
			objPeakSpeed4 = null;
			
			objDriveFreq = null;
		}
	}
}
