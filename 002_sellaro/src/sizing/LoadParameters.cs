/*
 * Abstract base for load parameter sets that carries only a type tag. Subclasses set it through
 * the write-only LoadType property, and callers read it with getloadType.
 */
namespace sellaro.sizing
{
	using System;
	
	public abstract class LoadParameters
	{
		public const System.String LINEAR_LOAD = "LinearLoad";
		public const System.String ROTARY_LOAD = "RotaryLoad";
		
		virtual public System.String LoadType
		{
			set
			{
				m_strLoadType = value;
			}
			
		}
		protected internal System.String m_strLoadType;
		
		// Empty constructor for subclasses
		public LoadParameters()
		{
		}
		
		public virtual System.String getloadType()
		{
			return m_strLoadType;
		}
	}
}
