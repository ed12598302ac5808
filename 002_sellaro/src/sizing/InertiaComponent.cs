namespace sellaro.sizing
{
	
	using System;
	using System.Collections;
	using CollectionException = sellaro.exception.CollectionException;

	/// <summary> This class is an abstract "super" class that represents an Inertia Component of field or application
	/// and the it's characteristics , the subclasses are the actual components of application or field </summary>
	
	public abstract class InertiaComponent:DBPersistent
	{
		public const string TYPE = "TYPE";
		public const string DESCRIPTION = "DESCRIPTION";
		public const string INERTIA = "INERTIA";
		public const string MASS = "MASS";
		public const string MATERIAL_ID = "MATERIAL_ID";
		public const string DENSITY = "DENSITY";
		public const string ENTRY_TYPE = "ENTRY_TYPE";
		public const string EFFECT_ON_NET = "EFFECT_ON_NET";
		
		protected internal System.Collections.Hashtable m_objInertiaCompHash;
		protected internal int m_InertiaCompParameterCount;
		
		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get 
			{
				return m_objInertiaCompHash.Values.GetEnumerator();
			}
			
		}
		
		/// <returns> int
		/// </returns>
		public virtual int ParameterCount
		{
			get 
			{
				return m_InertiaCompParameterCount;
			}
		}
		
		/// <summary>
		/// Called from the base constructor before any subclass constructor body runs, so an
		/// override must fill the table without depending on subclass field initializers.
		/// </summary>
		protected internal abstract void initializeParameters();
		
		public InertiaComponent()
		{
			m_objInertiaCompHash = null;
			m_InertiaCompParameterCount = 0;
			// The table must exist before initializeParameters runs, because the override writes
			// into it directly.
			m_objInertiaCompHash = new System.Collections.Hashtable(6, 1f);
			initializeParameters();
			// The count is taken once after initialization; later setParameter calls with new keys
			// do not change ParameterCount.
			m_InertiaCompParameterCount = m_objInertiaCompHash.Count;
		}

        /// <summary>
        /// Keys are the string constants of this class and its subclasses; any other key throws
        /// CollectionException.
        /// </summary>
        public virtual float getValue(string index)
		{
			Parameter objParameter = (Parameter) m_objInertiaCompHash[index];
			
			if (objParameter == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			
			return objParameter.FloatValue;
		}
		
		/// <summary> This method returns the Unit with which the value was being entered
		/// to the user, this method must not be used for calculations.
		/// 
		/// </summary>
		/// <param name="index">string is the index of the Parameter in the hashtable that
		/// has to be retrieved
		/// </param>
		/// <returns> int is the unit with which the value was being entered to the
		/// user
		/// @
		/// </returns>
		public virtual int getUnitID(string index)
		{
			Parameter objParameter = (Parameter) m_objInertiaCompHash[index];
			
			if (objParameter == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			
			return objParameter.UnitID;
		}
		
		/// <summary> This method returns the String Value of the Parameter at the given
		/// index.
		/// 
		/// </summary>
		/// <param name="index">string is the index of the Parameter in the hashtable that
		/// has to be retrieved
		/// </param>
		/// <returns> string is the String value of the Parameter at the given index
		/// @
		/// </returns>
		public virtual string getStringValue(string index)
		{
			Parameter objParameter = (Parameter) m_objInertiaCompHash[index];
			
			if (objParameter == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			
			return objParameter.StringValue;
		}
		
		/// <summary> This method is used to replace the Parameter class at the specified
		/// index.
		/// 
		/// </summary>
		/// <param name="index">is the value to find the component at
		/// </param>
		/// <param name="value">is the float value of the Parameter at the given index
		/// @
		/// </param>
		/// <param name="unitID">integer is the value of the Unit with which the value
		/// is going to be set
		/// 
		/// </param>
		public virtual void  setValue(string index, float value, int unitID)
		{
			// There is no null check here, so an unknown key throws NullReferenceException rather
			// than the CollectionException that the getters throw.
			Parameter objParameter = (Parameter) m_objInertiaCompHash[index];
			objParameter.FloatValue = value;
			objParameter.UnitID = unitID;
			return ;
		}
		
		/// <summary> This method is used to replace the Parameter class at the specified
		/// index.
		/// 
		/// </summary>
		/// <param name="index">is the value to find the component at
		/// </param>
		/// <param name="value">is the string value of the Parameter at the given index
		/// @
		/// </param>
		/// <param name="unitID">integer is the value of the Unit with which the value
		/// is going to be set
		/// 
		/// </param>
		public virtual void  setStringValue(string index, string value, int unitID)
		{
			Parameter objParameter = (Parameter) m_objInertiaCompHash[index];
			objParameter.StringValue = value;
			objParameter.UnitID = unitID;
			return ;
		}
		
		/// <summary> This method allows you to replace the whole Parameter with
		/// another one.Mostly this method is used internally and may not be
		/// necessary for an user.
		/// 
		/// </summary>
		/// <param name="index">is the value to find the component at
		/// </param>
		/// <param name="objParameter">is the parameter at the given index
		/// @
		/// </param>
		public virtual void  setParameter(string index, Parameter objParameter)
		{
			// This can add a key that initializeParameters did not create, and ParameterCount will
			// not reflect it.
			m_objInertiaCompHash[index] = objParameter;
			return ;
		}
	}
}
