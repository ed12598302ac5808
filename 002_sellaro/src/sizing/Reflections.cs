namespace sellaro.sizing
{
	/// <summary>Defines an abstract class for a collection of segments.
	/// </summary>
	abstract public class Reflections
	{
		/// <summary>
		/// This is the number of segments actually stored, not the capacity passed to the
		/// constructor.
		/// </summary>
		virtual public int Count
		{
			get
			{
				return vcReflections.Count;
			}
			
		}
		/// <summary>
		/// Holds the capacity given at construction and does not track later adds.
		/// </summary>
		protected internal int m_intCount = 1;
		protected internal System.Collections.ArrayList vcReflections;
		
		/// <summary>Constructs <code>Reflection</code> with specified initial capacity.</summary>
		/// <param name="intSize">the  initial capacity of <code>Reflection</code>.
		/// </param>
		public Reflections(int intSize)
		{
			m_intCount = intSize;
			vcReflections = System.Collections.ArrayList.Synchronized(new System.Collections.ArrayList(intSize));
		}
		
		/// <summary>Returns the element at the specified position in this <code>Reflection</code>.</summary>
		/// <param name="i">position of element to return.
		/// </param>
		/// <returns>the element at the specified position in this
		/// <code>Reflection</code>.
		/// </returns>
		abstract public Segment items(int i);
	}
}
