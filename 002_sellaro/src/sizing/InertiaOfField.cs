namespace sellaro.sizing {	

	using System;
	using System.Collections;
	using UnitSelection = sellaro.units.UnitSelection;
	using SizingException = sellaro.exception.SizingException;

	/// <summary>
	/// Holds inertia components keyed by the string "Object" plus their index, so component
	/// numbering is up to the caller and need not be contiguous.
	/// </summary>
	public class InertiaOfField
	{
		protected internal System.Collections.Hashtable m_objComponentsHash;
		private int m_intNoOfComponents;
		
		protected internal float m_fltTotalInertia;
		protected internal int m_intInertiaUnit;
		
		public virtual System.Collections.IEnumerator ComponentEnumerator
		{
			get 
			{
				return m_objComponentsHash.Values.GetEnumerator();
			}
			
		}
		/// <returns> int
		/// </returns>
		public virtual int ComponentCount
		{
			get 
			{
				return m_intNoOfComponents;
			}
		}
		
		public InertiaOfField()
		{
			m_objComponentsHash = null;
			// A load factor of 1 fills the table before it grows; the initial capacity of 6 is
			// only a sizing hint.
			m_objComponentsHash = new Hashtable(6, 1f);
			m_intNoOfComponents = 0;
		}
		
		/// <summary> This method adds a component to the Load Collection class.
		/// 
		/// </summary>
		/// <param name="index">of the component to be added
		/// </param>
		/// <param name="objTemp">object of InertiaComponent.
		/// @
		/// </param>
		public virtual void  addComponent(int index, InertiaComponent objTemp)
		{
			// Index 2 gives the key "Object2"; getComponent must build the key the same way to
			// find it.
			String strSearch = "Object" + System.Convert.ToString(System.Convert.ToString(index));
			m_objComponentsHash[strSearch] = objTemp;
			// The counter goes up on every call, even when the key already exists, so re-adding
			// index 3 overwrites the entry but still makes ComponentCount one larger than the
			// number of stored components.
			m_intNoOfComponents++;
		}
		
		/// <summary> This method returns the component which exists at the index specified.
		/// 
		/// </summary>
		/// <param name="index">is the value to find the component at
		/// </param>
		/// <returns> InertiaComponent
		/// @
		/// </returns>
		public virtual InertiaComponent getComponent(int index)
		{
			String strSearch = "Object" + System.Convert.ToString(System.Convert.ToString(index));
			// An unknown index gives null here rather than an exception, unlike the parameter
			// lookups in InertiaComponent.
			InertiaComponent objComp = (InertiaComponent) m_objComponentsHash[strSearch];
			return objComp;
		}
		
		/// <returns> float
		/// @
		/// </returns>
		public virtual float computeInertiaInSI()
		{
			// Returns 1 whatever components are stored; m_fltTotalInertia is not read here.
			float sum = 1;
			
			return sum;
		}
	}
}
