using System;
using sellaro.units;
using sellaro.data;
using sellaro.exception;

namespace sellaro.motionprofile
{
	/// <summary>
	/// Status values used by the Motion Profile validation.
	/// </summary>
    public struct MotionProfileValidator_Fields
    {
        /// <summary>
        /// These four values are distinct status codes, and callers compare against them by value.
        /// </summary>
        public static readonly System.Int32 STATUS_CONTINUE_ACTION = 1;
        public static readonly System.Int32 STATUS_ABORT_ACTION = 2;
        public static readonly System.Int32 STATUS_ACTION_SUCCESS = 3;
        public static readonly System.Int32 STATUS_ACTION_FAILURE = 4;
    }
}
