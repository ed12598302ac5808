using System;
namespace sellaro.sizing
{
	
	/// <summary>Abstract parent Class Load</summary>
	abstract public class Load:DBPersistent
	{
		virtual public Reflections OutputReflections
		{
			get
			{
				return m_outputReflections;
			}
			
		}
		/// <summary> Sets the motion profile associated with this load.</summary>
		abstract public sellaro.motionprofile.MotionProfile MotionProfile
		{
			set;
			
		}
		/// <summary> Gets the total number of Load Parameters.
		/// </summary>
		abstract public int ParameterCount
		{
			get;
			
		}
		virtual public System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHashLoadParameters.Values.GetEnumerator();
			}
			
		}
		/// <summary> Provides a loose definition for a reflection asosciated with asingle segment. this becomes a concrete interface only when
		/// extended. </summary>
		protected internal Reflections m_outputReflections;
		/// <summary> Motion profile associated with this load. Refer to MotionProfile for specification on
		/// motion profile files.This has to be set in the base class so that the actual loads can use it.
		/// </summary>
		protected internal sellaro.motionprofile.MotionProfile m_objMotionProfile; //motion profile
		/// <summary>This has to be declared in the base class so that the actual loads can use it.</summary>
		protected internal System.Collections.Hashtable m_objHashLoadParameters;
		/// <summary>Keeps track of the status of the Input Reflections assignment with the load and
		/// whether the Motion Profile is set.</summary>
		protected internal bool bInputReflectionsSet = false, bMotionProfileSet = false;
		/// <summary> Calculates the actuator reflections. Throws a LoadException if the initial or final reflections had
		/// not been defined.
		/// </summary>
		abstract public void  computeReflections();
		
		/// <summary> Populates the hashtable with the Load Parameters at the appropriate index
		/// using the appropriate constant provided by the implemetation classes. This method must be provided by
		/// all the implementation classes which inherit this class (both directly and indirectly).
		/// </summary>
		abstract protected internal void  initializeParameters();
		/// <summary> Default Load constructor. Initializes default Load Parameters. </summary>
		public Load()
		{
			// The table is created before initializeParameters, so overrides can fill it. Derived
			// constructor bodies have not run yet at this point.
			m_objHashLoadParameters = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(5));
			initializeParameters();
		}
		/// <summary> Sets the given Load Parameter with a new Parameter object.
		/// The purpose of this method is to provide an efficient mean whereby a user, would like to create his own parameter
		/// and set into the Load. This method also would avoid the unneccessary book keeping of display strings
		/// and strings entered etc.
		/// </summary>
		virtual public void  setParameter(System.String index, Parameter objParameter)
		{
			// Recreates the table if a subclass cleared it, so a set still succeeds.
			if (m_objHashLoadParameters == null)
			{
				m_objHashLoadParameters = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(5));
			}
			m_objHashLoadParameters[index] = objParameter;
			// Setting any parameter marks the input as supplied, whichever key was set.
			bInputReflectionsSet = true;
		}
	}
}
