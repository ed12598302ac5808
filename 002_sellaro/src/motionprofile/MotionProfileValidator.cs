/*
 * Declares paired before and after hooks for four edits of a motion profile: adding, deleting or
 * replacing a segment, and adding a profile; each hook returns a bool, and two read-only strings
 * carry the status and message.
 */
using System.Windows.Forms;

using sellaro.units;
namespace sellaro.motionprofile
{
    public interface MotionProfileValidator
    {
        string LastStatus
        {
            get;
        }
        string LastMessage
        {
            get;
        }

        bool beforeAddSegment(MotionSegment motionsegment, int i, MotionProfile motionprofile);
        /// <summary>
        /// The delete hooks take no segment, only the int position and the profile.
        /// </summary>
        bool beforeDeleteSegment(int i, MotionProfile motionprofile);
        bool beforeAddProfile(MotionProfile motionprofile, int i, MotionProfile motionprofile1);
        bool beforeReplaceSegment(MotionSegment motionsegment, int i, MotionProfile motionprofile);

        bool afterAddSegment(MotionSegment motionsegment, int i, MotionProfile motionprofile);
        bool afterDeleteSegment(int i, MotionProfile motionprofile);
        bool afterAddProfile(MotionProfile motionprofile, int i, MotionProfile motionprofile1);
        bool afterReplaceSegment(MotionSegment motionsegment, int i, MotionProfile motionprofile);
    }
}
