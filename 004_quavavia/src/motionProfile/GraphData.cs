/*
 * Builds a velocity-against-time plot string of "x,y~" pairs in pointString for a move with curved
 * ends. setGraphParameters must run first because it sets the 100-point resolution, and until then
 * the step size divides by zero. makeString emits a curved rise, one straight-segment end point,
 * then a curved approach to the maximum. In append mode it continues from where the previous curve
 * ended.
 */
using System;

namespace quavavia.motionProfile
{
	[Serializable]
	public class GraphData
	{
		public virtual void setGraphParameters(float u, float v, float a, float t, float td, float Jp)
		{
			CurveInitialVelocity = u;
			CurveMaxVelocity = v;
			CurveAccel = a;
			CurveSegTime = t;
			CurveDwellTime = td;

			CurveJerk = Jp;
			CurveNoOfPointsPlottedOnXAxis = 100;
		}
		public virtual void  makeStringFromPoints(bool appendMode, float pointX, float pointY)
		{
			if (appendMode)
			{
				pointString = pointString + pointX + "," + pointY + "~";
			}
		}

		public virtual System.String makeString(bool appendMode)
		{
			float i;
			float p;
			float temp;

			float curveMaxValForYAxis = CurveInitialVelocity;
			float curveMaxValForXAxis;

			float time = CurveSegTime;
			float Accel = CurveAccel;
			float xvalue = 0;
			float curveMax = CurveMaxVelocity;

			if (!appendMode)
			{
				pointString = "" + (0) + "," + curveMaxValForYAxis + "~";
			}


			// CurveJerk is the fraction of time taken by each curved part. With time 1 and Jerk
			// 0.25, the rise ends at 0.25, the straight part at 0.75 and the curve at 1, in steps
			// of 0.01.
			float increment = time / CurveNoOfPointsPlottedOnXAxis;
			float firstSegTime = time * CurveJerk;
			float secondSegTime = time * (1 - CurveJerk);
			float thirdSegTime = time;

			if (appendMode)
			{
				StartTime = ThirdSegTime;
				FirstSegTime = StartTime + firstSegTime;
				SecondSegTime = StartTime + secondSegTime;
				ThirdSegTime = StartTime + thirdSegTime;
			}
			else
			{
				StartTime = 0f;
				FirstSegTime = firstSegTime;
				SecondSegTime = secondSegTime;
				ThirdSegTime = thirdSegTime;
			}

			if (firstSegTime > 0)
			{
				// Counters step in units of increment in absolute time. xvalue is the time since
				// StartTime, and StartTime is added back for the plotted x.
				for (i = (StartTime / increment); i <= (FirstSegTime / increment); i++)
				{
					xvalue = i * increment - StartTime;
                    curveMaxValForYAxis = CurveInitialVelocity + Accel * (xvalue * xvalue) / (2 * CurveJerk * time);
					temp = StartTime;

					pointString = "" + pointString + ((xvalue + temp)) + "," + curveMaxValForYAxis + "~";
				}
			}

			// A straight part exists only when CurveJerk is below 0.5, and its single end point is
			// enough to mark it.
			if ((secondSegTime - firstSegTime) > 0)
			{
				curveMaxValForXAxis = SecondSegTime;
				curveMaxValForYAxis = Accel * secondSegTime + CurveInitialVelocity - Accel * firstSegTime / 2;

				pointString = "" + pointString + (curveMaxValForXAxis) + "," + curveMaxValForYAxis + "~";

			}

			if ((thirdSegTime - secondSegTime) > 0)
			{
				for (p = SecondSegTime / increment; p <= (ThirdSegTime / increment); p++)
				{
					xvalue = p * increment - StartTime;
					// Equal to curveMax − Accel·(time − x)²/(2·time·CurveJerk), so the curve
					// reaches curveMax exactly at x = time.
					curveMaxValForYAxis = curveMax - (Accel / (time * CurveJerk)) * (((xvalue * xvalue) / 2) - xvalue * time + (time * time) / 2);
					temp = StartTime;

					pointString = "" + pointString + ((xvalue + temp)) + "," + curveMaxValForYAxis + "~";
				}
			}
			return pointString;
		}

		public virtual System.String GetPointString()
		{
			return pointString;
		}

		private int CurveNoOfPointsPlottedOnXAxis = 0;
		private System.String pointString = "";

		

		private float CurveInitialVelocity, CurveMaxVelocity, CurveAccel, CurveSegTime, CurveDwellTime, CurveJerk;
		private float StartTime, FirstSegTime, SecondSegTime, ThirdSegTime;
	}
}
