using System;
using sellaro.exception;

namespace sellaro.sizing
{
    /// <summary>
    /// This class contains core managed objects of a RotaryReflections object and
    /// methods to peform sizing calculations on data stored in RotaryReflections object.
    /// </summary>
    public class RotaryReflections : Reflections
    {
        private float m_fltRunTorque;
        private float m_fltMaxRmsTorque;

        #region Properties..
        /// <summary>
        /// This property retrieves Run Torque as a float value.
        /// </summary>
        public virtual float SIRunTorque
        {
            get
            {
                return m_fltRunTorque;
            }
        }

        /// <summary>
        /// This property retrieves MaxRMSTorque as a float value.
        /// </summary>
        public virtual float MaxRMSTorque
        {
            get
            {
                return m_fltMaxRmsTorque;
            }
        }
        #endregion

        #region Constructor..
        /// <summary>
        /// This functions initializes Run Torque and RMS Torque values.
        /// </summary>
        /// <param name="count"></param>
        public RotaryReflections(int count)
            : base(count)
        {
            // Allocate all the local data-member objects
            m_fltRunTorque = 0;
            m_fltMaxRmsTorque = 0;
        }
        #endregion

        #region Public Methods..

        /// <summary>
        /// This function retrieves segment at a particular index.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public override Segment items(int index)
        {
            // The cast throws if an item in the collection is not a SegmentRotaryReflections.
            return (SegmentRotaryReflections)vcReflections[index];
        }

        /// <summary>
        /// This function inserts an object into a collection at the specified index.
        /// </summary>
        /// <param name="index"></param>
        /// <param name="objParam"></param>
        public virtual void setSegment(int index, Object objParam)
        {
            // Inserts rather than replaces, so the items after the index move up by one.
            vcReflections.Insert(index, objParam);
        }

        /// <summary>
        /// This function iterates through "SegmentRotaryReflections" items
        /// and compares values of current of next items to set required torque values.
        /// </summary>
        public virtual void computeTorques()
        {
            // Reset first so that a later call does not keep a maximum from an earlier set of
            // segments.
            m_fltMaxRmsTorque = 0;
            m_fltRunTorque = 0;
            for (int ncount = 0; ncount < Count; ncount++)
            {
                // Magnitudes are compared and stored, so both results are never negative, and they
                // stay 0 when there are no segments.
                if (System.Math.Abs(m_fltMaxRmsTorque) < System.Math.Abs(items(ncount).getSIValue((int)SegmentReflections.PPARAMETERS.RMS_TOTAL_TORQUE)))
                    m_fltMaxRmsTorque = System.Math.Abs(items(ncount).getSIValue((int)SegmentReflections.PPARAMETERS.RMS_TOTAL_TORQUE));
                if (System.Math.Abs(m_fltRunTorque) < System.Math.Abs(items(ncount).getSIValue((int)SegmentReflections.PPARAMETERS.RUN_TORQUE)))
                    m_fltRunTorque = System.Math.Abs(items(ncount).getSIValue((int)SegmentReflections.PPARAMETERS.RUN_TORQUE));
            }
        }
        #endregion
    }
}
