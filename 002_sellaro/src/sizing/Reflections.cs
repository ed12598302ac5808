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

		/// <summary>
		/// Reflection indices of a reducer's rotary segments. The peak and RMS totals add
		/// PEAK_/RMS_GRAVITATIONAL_TORQUE to the stage's own gravitational torque, so these two
		/// stand for the peak and RMS acceleration torques of the output segment.
		/// </summary>
		public enum reflectionsparameters
		{
			INITIAL_VELOCITY = SegmentRotaryReflections.INITIAL_VELOCITY,
			FINAL_VELOCITY = SegmentRotaryReflections.FINAL_VELOCITY,
			ACCELERATION = SegmentRotaryReflections.ACCELERATION,
			DISPLACEMENT = SegmentRotaryReflections.DISPLACEMENT,
			AVERAGE_VELOCITY = SegmentRotaryReflections.AVERAGE_VELOCITY,
			TOTAL_INERTIA = SegmentRotaryReflections.TOTAL_INERTIA,
			JERK_PC = SegmentRotaryReflections.JERK_PERCENTAGE,
			ADVERSE_TORQUE = SegmentRotaryReflections.THRUST_TORQUE,
			ADVERSE_PEAK_TORQUE = SegmentRotaryReflections.PEAK_THRUST_TORQUE,
			ADVERSE_RMS_TORQUE = SegmentRotaryReflections.RMS_THRUST_TORQUE,
			GRAVITATIONAL_TORQUE = SegmentRotaryReflections.GRAVITATIONAL_TORQUE,
			FRICTIONAL_TORQUE = SegmentRotaryReflections.FRICTION_TORQUE,
			PEAK_GRAVITATIONAL_TORQUE = SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE,
			RMS_GRAVITATIONAL_TORQUE = SegmentRotaryReflections.RMS_ACCELERATION_TORQUE,
			ACCELERATION_LOSS_TORQUE = SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE,
			LOAD_LOSS_TORQUE = SegmentRotaryReflections.LOAD_LOSS_TORQUE
		}
	}
}
