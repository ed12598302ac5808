/*
 * Holds a group's start and end indices, a class name, a group reference and an optional
 * analysis-profile reference. The presence flag is kept apart from the pointer: setting the
 * pointer leaves AnalysisProfileStatus unchanged, so callers set both themselves.
 */
namespace quavavia.motionProfile
{
	public class MotionGroup
	{
		public int vStartIndex = 0;
		public int vEndIndex = 0;
		public string vClassName = "";
		public object objGroupPointer = null;
        private object AnalysisProfilePointer = null;
        private bool bAnalysisProfilePresent = false;
        public virtual bool AnalysisProfileStatus
        {
            get
            {
                return bAnalysisProfilePresent;
            }
            set
            {
                bAnalysisProfilePresent = value;
            }
        }

        public virtual void setAnalysisProfilePointer(object bAPPPtr)
        {
            AnalysisProfilePointer = bAPPPtr;
        }
        
        public virtual object getAnalysisProfilePointer()
        {
            return AnalysisProfilePointer;
        }
    }
}
