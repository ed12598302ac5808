/*
 * Declares a bool-returning check before and after a single segment is calculated, with read-only
 * status and message strings.
 */
using System.Windows.Forms;

using sellaro.units;
namespace sellaro.motionprofile
{
    public interface MotionSegmentValidator
    {
        string LastStatus
        {
            get;
        }
        string LastMessage
        {
            get;
        }

        bool beforeCalculateSegment(MotionSegment motionsegment);
        bool afterCalculateSegment(MotionSegment motionsegment);
    }
}
