namespace sellaro.sizing
{
	/// <summary> Class Torque Speed Record which holds torque-speed parameters of current record.</summary>
	public class TorqueSpeedRecord{
		
		internal string m_strDbMotor = null;
		internal string m_strDbAmp = null;
		internal float m_strDbVolt = 0;
		/// <summary>
		/// The field names carry the prefixes as they stand, so m_strDbVolt holds a float.
		/// </summary>
		internal string m_strDbCurveType = null;
		internal float m_fltDbFreq = 0;
		
		
		/// <summary>   
		/// 	Default Constructor
		/// </summary>
		internal TorqueSpeedRecord(){
		}
		
	}
}
