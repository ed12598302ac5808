/*
 * Holds one named input value for a component or load: a type code, a string form and a float
 * form, the unit the value is entered in, the unit entity that unit belongs to, an entered flag
 * and display text. The constants give the type codes and, under several other names, entity ids
 * taken from UnitEntity.
 */
using System;
namespace sellaro.sizing
{
	
	public class Parameter
	{
		/// <summary>
		/// Type codes stored in Type; only STRING, FLOAT and INTEGER are distinct values, and every
		/// later name in this group is an alias of FLOAT or STRING.
		/// </summary>
		public const int STRING = 1;
		public const int FLOAT = 2;
		public const int INTEGER = 3;
		// Other names of the type codes above
		public const int INPUT = FLOAT;
		public const int NUMERICPARAM = FLOAT;
		public const int ACTUATOR_SELECTION = FLOAT;
		public const int PTYPE_INPUT_REFLECTION = FLOAT;
		public const int FloatType = FLOAT;
		public const int TYPE_USERINPUT = FLOAT;
		public const int INFORMATIVE = STRING;
		public const int TEXTPARAM = STRING;
		public const int PTYPE_PARAMETER = STRING;
		public const int StringType = STRING;
		public const int TYPE_STRING = STRING;
		/// <summary>
		/// Its single member WRITE has the value 2, the FLOAT code.
		/// </summary>
		public enum ParamType { WRITE = FLOAT }
		// Unit entities of parameters
		public const int UNIT_MASS = sellaro.units.UnitEntity.MASS;
		public const int UNIT_FORCE = sellaro.units.UnitEntity.FORCE;
		public const int UNIT_INERTIA = sellaro.units.UnitEntity.INERTIA;
		public const int MI = sellaro.units.UnitEntity.INERTIA;
		public const int UNIT_TORQUE = sellaro.units.UnitEntity.TORQUE;
		public const int TORQUE = sellaro.units.UnitEntity.TORQUE;
		public const int MECH_SPEED = sellaro.units.UnitEntity.ANGULAR_VELOCITY;
		public const int CURRENT = sellaro.units.UnitEntity.CURRENT;
		public const int VOLTAGE = sellaro.units.UnitEntity.VOLTAGE;
		public const int NONE = sellaro.units.UnitEntity.NO_UNIT;
		public const int UNIT_INTEGER = sellaro.units.UnitEntity.NO_UNIT;
		
		virtual public System.String Name
		{
			get
			{
				return m_strName;
			}
			
			set
			{
				m_strName = value;
			}
			
		}
		virtual public int Type
		{
			get
			{
				return m_intType;
			}
			
			set
			{
				m_intType = value;
			}
			
		}
		virtual public System.String StringValue
		{
			get
			{
				return m_strValue;
			}
			
			set
			{
				m_strValue = value;
			}
			
		}
		/// <summary>
		/// FloatValue is in the unit named by UnitID; MechanicalComponent.getSIValue converts it
		/// with UnitEntityID and UnitID, so changing UnitID without FloatValue changes the
		/// converted result.
		/// </summary>
		virtual public float FloatValue
		{
			get
			{
				return m_fValue;
			}
			
			set
			{
				m_fValue = value;
			}
			
		}
		virtual public int UnitID
		{
			get
			{
				return m_intUnitID;
			}
			
			set
			{
				m_intUnitID = value;
			}
			
		}
		virtual public int UnitEntityID
		{
			get
			{
				return m_intUnitEntityID;
			}
			
			set
			{
				m_intUnitEntityID = value;
			}
			
		}
		virtual public bool IsEntered
		{
			get
			{
				return m_bIsEntered;
			}
			
			set
			{
				m_bIsEntered = value;
			}
			
		}
		virtual public System.String DisplayText
		{
			get
			{
				return m_strTextDisplay;
			}
			
			set
			{
				m_strTextDisplay = value;
			}
			
		}
		
		private System.String m_strName;
		private int m_intType;
		private System.String m_strValue;
		private System.String m_strTextDisplay;
		private float m_fValue;
		private int m_intUnitID;
		private int m_intUnitEntityID;
		private bool m_bIsEntered;
		
		public Parameter()
		{
		}
		
		/// <summary>
		/// Display text starts as the name, e.g. a parameter named EFFICIENCY shows EFFICIENCY
		/// until DisplayText is set.
		/// </summary>
		public Parameter(System.String strName, int intType, System.String strStringValue, float fltFloatValue, int intUnitID, int intUnitEntityID, bool bIsEntered)
		{
			m_strName = strName;
			m_intType = intType;
			m_strValue = strStringValue;
			m_fValue = fltFloatValue;
			m_intUnitID = intUnitID;
			m_intUnitEntityID = intUnitEntityID;
			m_bIsEntered = bIsEntered;
			m_strTextDisplay = m_strName;
		}
		
		/// <summary>
		/// Leaves the float value, unit id and entity id at 0, IsEntered false and DisplayText
		/// null; an entity id of 0 matches none of the UnitEntity ids.
		/// </summary>
		public Parameter(System.String strName, int intType, System.String strValue)
		{
			m_strName = strName;
			m_intType = intType;
			m_strValue = strValue;
		}
	}
}
