using System;
using sellaro.exception;
using sellaro.motionprofile;

namespace sellaro.sizing
{
	/// <summary> This class is used by the linear load class to provide the interface for  convenient storage 
	/// and retrieval of the reflected parameters. It stores an object of type SegmentLinearReflections
	/// for each item that it processes. The items are typically segments in the motion profile. 
	/// </summary>

    public class LinearReflections:Reflections
    {

		public LinearReflections(int count) : base(count)
		{

		}

		/// <summary> Returns the SegmentLinearReflections object
		/// 
		/// </summary>
		/// <returns> the Object specified by the <code>index</code>
		/// </returns>
        public override Segment items(int index)
        {
            // This cast fails if the slot holds any other type.
            return (SegmentLinearReflections)vcReflections[index];
        }

        public virtual void setSegment(int index, object objParam)
		{
			// Insert moves the later items along; items are expected to be added in index order
			// from 0 to stay aligned with the segments.
			vcReflections.Insert(index, objParam);

		}

	}
}
