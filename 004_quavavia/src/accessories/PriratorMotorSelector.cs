/*
 * Sizes a motor and drive pairing against a motion profile. ComputeSolutions builds the candidate
 * solutions; in the non-database path this is one candidate read from user-defined preferences.
 * calculateFinalReflections turns the segments set through Reflections into a required peak point
 * and an RMS continuous point for each candidate. doOptimumValidation checks each candidate's
 * torque-speed curves, speed and inertia ratio against safety margins, marks it accepted or
 * rejected, and orders all candidates by SYSTEM_RANK into motorSoln, which getSolution reads and
 * sort reorders. Callers set ApplicationPreferences and Reflections and call initializeResources
 * before ComputeSolutions, and must set XMLOutputter whenever DebugStatus is true.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using sellaro.exception;
using sellaro.webcd;
using sellaro.sizing;

namespace quavavia.accessories
{
	/// <summary>
	/// All results of a run live in instance fields, so each ComputeSolutions call overwrites the
	/// lists, totals and motorSoln left by the previous one.
	/// </summary>
	public class PriratorMotorSelector : MotorSelector
	{
		#region "Constants"

		/// <summary>
		/// SafetyFactorTorque scales the required peak torque. SafetyFactorMaxVelocity scales both
		/// the required RMS torque and the velocity used in the velocity check. At 1.0 neither
		/// changes any value.
		/// </summary>
		private const float SafetyFactorTorque = 1.0f;
		private const float SafetyFactorMaxVelocity = 1.0f;
		#endregion

        #region "Private Members"

		/// <summary>
		/// calculateFinalReflections overwrites these per candidate, so after its loop they hold
		/// the last candidate's values. doOptimumValidation reads m_fltMaxVelocity from here.
		/// </summary>
		private float m_fltPeakTorque=0f;
		private float m_fltMaxVelocity=0f;
		/// <summary>
		/// Required RMS torque of the candidate most recently processed by
		/// calculateFinalReflections.
		/// </summary>
		private float m_fltReqRMS = 0f;
        /// <summary>
        /// Largest segment inertia (segment value 7) seen across all segments. It is exposed as
        /// SystemInertia and is the numerator of every inertia ratio.
        /// </summary>
        private float m_fSysInertia = 0f;
		private float m_fltPeakSpeed = 0f;
		/// <summary>
		/// RMS speed over the whole cycle. It depends only on the segments, so it is the same for
		/// every candidate.
		/// </summary>
		private float m_fltTotRMSSpeed = 0f;

		/// <summary>
		/// Every candidate in the order it was built. TotalSolutionCount counts it whether a
		/// candidate was accepted or not.
		/// </summary>
		private ArrayList m_objSolution=ArrayList.Synchronized(new ArrayList(10));
		/// <summary>
		/// The same candidates reordered by doOptimumValidation's insertion by SYSTEM_RANK.
		/// motorSoln is copied from this list.
		/// </summary>
		private ArrayList m_objFinalFilter=ArrayList.Synchronized(new ArrayList(10));

		/// <summary>
		/// Set only by a successful initializeResources. ComputeSolutions refuses to run while it
		/// is false.
		/// </summary>
		private bool IsResourceInitialized = false;
		/// <summary>
		/// Number of candidates doOptimumValidation accepted in its last run.
		/// </summary>
		private int m_intSelectedCount = 0;

		/// <summary>
		/// Array returned by getSolution and reordered in place by sort. It stays null until
		/// doOptimumValidation runs, so getSolution and sort throw NullReferenceException before
		/// the first ComputeSolutions.
		/// </summary>
		private PriratorMotorSolution[] motorSoln = null;
		#endregion

		#region "Public Data"
		/// <summary>
		/// Replaced by a fresh object on each user-defined run, then added to m_objSolution as the
		/// only candidate.
		/// </summary>
		internal PriratorMotorSolution m_objEmerSoln=new PriratorMotorSolution();
		/// <summary>
		/// Loaded in ComputeSolutions. hasBrake and doOptimumValidation both read it, so they
		/// depend on that load having happened first.
		/// </summary>
		internal MSPreferences m_objPref=null;
		internal PriraTorUserDefinedApp m_objPrefApp = null;
		/// <summary>
		/// Holds the parsed SAFEMARG_RATIO preference, not a computed ratio, and is returned by
		/// SmallestSelInertiaRatio.
		/// </summary>
		private float m_fInertia=-1;
		/// <summary>
		/// Starts at -1 and is only ever raised, in doOptimumValidation, to the largest absolute
		/// gap between the configured ratio and a candidate's InertiaRatio. ComputeSolutions does
		/// not reset it.
		/// </summary>
		private float m_fInertiaTot=-1;

		/// <summary>
		/// Every debug branch writes to this writer without a null check.
		/// </summary>
		private CmpFileOutputWriter m_objFOWriter=null;
		private bool m_boolDebug=false;
		
		#endregion

		#region "Public Constructors"
		public PriratorMotorSelector()
		{				
		}
		#endregion

		#region "Public Methods"

		/// <summary>
		/// Initializes the resources like database connections etc.
		/// </summary>
		public virtual void initializeResources()
		{
			// Repeat calls return at once, so calling this more than once is harmless.
			if (IsResourceInitialized) return ;
			try
			{
				ensureDalConnection() ;
				IsResourceInitialized = true ;
			}
			catch(Exception e)
			{
				IsResourceInitialized = false ;
				closeDalConnection() ;
				throw new DataException(e) ;
			}
		}

		/// <summary>
		/// Closes the resources like database connectoions etc.
		/// </summary>
		public virtual void closeResources()
		{
			// Clearing the flag makes ComputeSolutions throw until initializeResources is called
			// again.
			IsResourceInitialized = false ;
			closeDalConnection() ;
		}

		/// <summary>
		/// Computes the solutions that satisfy the given requirements. 
		/// </summary>
		public virtual int ComputeSolutions()
		{
			// Guard that enforces the call order initializeResources, then ComputeSolutions.
			if (! IsResourceInitialized)
				throw new SizingException("Please call initializeResources() before calling computeSolutions()") ;

			/// Clear the Solutions and recompute with different requirementsw/Preferences
            //must be done so that this object can be used to compute different set of 		

			//solutions for different requirements/preferences.
			m_fltPeakTorque=0f;
            m_fltMaxVelocity = 0f;
            m_fltReqRMS = 0f;
            m_fSysInertia = 0f;
            m_fltPeakSpeed = 0f;
            m_fltTotRMSSpeed = 0f;

			// m_objFinalFilter must start empty, because doOptimumValidation appends every
			// candidate to it.
			m_objSolution.Clear() ;
			m_objFinalFilter.Clear() ;

			// Reads the preference string last assigned through ApplicationPreferences.
			SizingStringFactory objStrFactory=new SizingStringFactory(m_strApplicationPreferences, "") ;
			m_objPref=(MSPreferences) objStrFactory.loadPreferences(1);
			 
			
            float fltPrefFreq=0f;
			// Only the exact text DATABASE takes the first branch. Any other value builds a single
			// candidate from the user-defined application values.
			if(m_objPref.getParameter("SELECTION_TYPE").StringValue.Equals("DATABASE"))
			{
				fetchAllSolutions();
			}
			else
			{
				m_objPrefApp = objStrFactory.loadUserDefinedApp(1);
				m_objEmerSoln = new PriratorMotorSolution();
				Curve objCurve=null;
				Point objPoint=null;
				ArrayList objPoints=null;
				float fltSpeed=0f;
				float fltTorque=0f;
				CurveCollection objCollect = null;

				// Points are added to the peak curve in the order 1 to 4, each a (speed, torque)
				// pair converted by getSIValue.
				objPoints=ArrayList.Synchronized(new ArrayList(10));
				fltSpeed=m_objPrefApp.getSIValue("PEAK_SPEED1");
				fltTorque=m_objPrefApp.getSIValue("PEAK_TORQUE1");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("PEAK_SPEED2");
				fltTorque=m_objPrefApp.getSIValue("PEAK_TORQUE2");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("PEAK_SPEED3");
				fltTorque=m_objPrefApp.getSIValue("PEAK_TORQUE3");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("PEAK_SPEED4");
				fltTorque=m_objPrefApp.getSIValue("PEAK_TORQUE4");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				objCurve = new Curve();
				objCurve.UserDefinedPoints = objPoints;
				objCurve.SetPoints();

				objCollect = new CurveCollection();
                // doOptimumValidation looks curves up by CURVEFREQUENCY plus the candidate's
                // DEFAULT_FREQ, so the key text built here has to match that value's string form.
                fltPrefFreq = m_objPrefApp.getParameter("DRIVE_FREQ").FloatValue;
				objCollect.setCurve(objCurve, "CURVEFREQUENCY" + fltPrefFreq);

				m_objEmerSoln.PeakCurveCollection = objCollect;

				// The continuous curve is built the same way and stored under the same frequency
				// key.
				objPoints=ArrayList.Synchronized(new ArrayList(10));
				fltSpeed=m_objPrefApp.getSIValue("CONTINUOUS_SPEED1");
				fltTorque=m_objPrefApp.getSIValue("CONTINUOUS_TORQUE1");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("CONTINUOUS_SPEED2");
				fltTorque=m_objPrefApp.getSIValue("CONTINUOUS_TORQUE2");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("CONTINUOUS_SPEED3");
				fltTorque=m_objPrefApp.getSIValue("CONTINUOUS_TORQUE3");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				fltSpeed=m_objPrefApp.getSIValue("CONTINUOUS_SPEED4");
				fltTorque=m_objPrefApp.getSIValue("CONTINUOUS_TORQUE4");
				objPoint=new Point();
				objPoint.setXYValues(fltSpeed,fltTorque);
				objPoints.Add(objPoint);

				objCurve = new Curve();
				objCurve.UserDefinedPoints = objPoints;
				objCurve.SetPoints();

				objCollect = new CurveCollection();
				objCollect.setCurve(objCurve, "CURVEFREQUENCY" + fltPrefFreq);

				m_objEmerSoln.ContinuousCurveCollection = objCollect;

				// We don't know generic speed and torque limits yet
				m_objEmerSoln.setStringValue("MOTORMODEL", m_objPrefApp.getParameter("MOTOR_NAME").StringValue, 1); 
				// In this class the motor and drive names are used only in debug output.
				m_objEmerSoln.setStringValue("DRIVEMODEL", m_objPrefApp.getParameter("DRIVE_NAME").StringValue, 1);
				// ready to store motor related params
				m_objEmerSoln.setFloatValue("MOTOR_INERTIA", m_objPrefApp.getSIValue("MOTOR_INERTIA"), 1);
				// MAXSPEED is the motor limit that doOptimumValidation compares twice: once
				// against MaxSpeed with the SAFEMARG_SPEED margin, and once against the required
				// maximum velocity.
				m_objEmerSoln.setFloatValue("MAXSPEED", m_objPrefApp.getSIValue("MAX_SPEED"), 1);
				// DEFAULT_FREQ later selects the peak and continuous curves from their
				// collections.
				m_objEmerSoln.setFloatValue("DEFAULT_FREQ", m_objPrefApp.getSIValue("DRIVE_FREQ"), 1);
				// With these torques at zero, getVal's CONTINUOUSTORQUE and PEAKTORQUE keys reduce
				// to RuntimeRank for this candidate, for example 0 * 10000 + 2 = 2.
				m_objEmerSoln.setFloatValue("CONTINUOUS_TORQUE", 0.0f, 1);
				m_objEmerSoln.setFloatValue("PEAK_TORQUE", 0.0f, 1);

				m_objSolution.Add(m_objEmerSoln);
			}

            // calculateFinalReflections must run first. It sets PeakPoint, ContinuousPoint,
            // m_fSysInertia and m_fltMaxVelocity, and doOptimumValidation reads all of them.
            calculateFinalReflections();
            doOptimumValidation();
			
			// Counts all candidates, including rejected ones. SelectedSolutionCount gives the
			// accepted count.
			return this.TotalSolutionCount ;
		}

		/// <summary>
		/// Computes the solutions that satisfy the given requirements. 
		/// </summary>
		/// <param name="start">starting point to compute solutions</param>
		/// <param name="maxCount">maximum number of solutions to compute</param>
		public virtual int ComputeSolutions(int start, int maxCount)
		{
			return 1;
		}

		/// <summary>
		/// Returns the solutions indexed by i. The solutions are
		/// to be computed first using computeSolutions()
		/// </summary>
		/// <param name="intNo"></param>
		/// <returns></returns>
		public virtual MotorSolution getSolution(int intNo)
		{
			// The index follows motorSoln's current order: SYSTEM_RANK order after
			// ComputeSolutions, or the order left by the last sort call.
			return motorSoln[intNo];
		}


		/// <summary>
		/// Sets the Reflections collection. Since this is not required by Optima class,
		/// there is no get. Do not set this property again before calling calcSolutions.
		/// Set this before calling calcSolutions.
		/// </summary>
		public virtual Reflections Reflections
		{
			set
			{
				// The count is read only here, so segments added to the collection afterwards are
				// not visited by calculateFinalReflections.
				m_finalReflections=value ;
                m_intReflectionsCount = m_finalReflections.Count;
			}
		}


		private Reflections m_finalReflections;
		private int m_intReflectionsCount;
		private string m_strApplicationPreferences;
		public virtual string ApplicationPreferences
		{
			set
			{
				m_strApplicationPreferences = value ;
			}
		}
		#endregion

		#region "Public properties"
		/// <summary>
		/// Returns the total number of solutions.
		/// </summary>
		/// <returns></returns>
		public virtual int TotalSolutionCount
		{
			get
			{
				// Counts m_objSolution, so rejected candidates are included.
				return m_objSolution.Count;
			}
		}

		public virtual int SelectedSolutionCount
		{
			get
			{
				// Stays 0 until doOptimumValidation has run.
				return m_intSelectedCount;
			}
		}

		public virtual float SystemInertia
		{
			get
			{
				// Largest segment inertia from the last calculateFinalReflections run, without any
				// motor inertia added.
				return m_fSysInertia;
			}
		}

		/// <summary>
		///  This Gives us the Inertia Ratio of the First Finlal Solution
		/// </summary>
		public virtual float SmallestSelInertiaRatio
		{
			get
			{
				// Returns the SAFEMARG_RATIO preference as parsed by doOptimumValidation, or -1
				// before the first run.
				return m_fInertia;
			}
		}

		public virtual float SmallestInertiaRatio
		{
			get
			{
				// Largest absolute difference between the configured ratio and any candidate's
				// InertiaRatio.
				return m_fInertiaTot;
			}
		}

		/// <summary>
		/// Sets the Optional Object for capturing the intermediate and final results.
		/// Use this when required. Before calling calcSolution(), set this property to
		/// the CmpFileOutputWriter made from user output file
		/// </summary>
		public virtual CmpFileOutputWriter XMLOutputter
		{
			set
			{
				m_objFOWriter=value;
			}
		}

		public virtual bool DebugStatus
		{
			set
			{
				// When true, every computation step writes tagged output through XMLOutputter,
				// which must then be set.
				m_boolDebug=value;
			}
		}
		#endregion

		#region Private Methods 

		/// <summary>
		/// Checks whether motor has brake or not
		/// </summary>
		/// <returns></returns>
		private bool hasBrake()
		{
			try
			{
				// Only the exact string "1" counts as a brake. This is re-read on every call, and
				// the computations call it many times.
				if(m_objPref.getParameter("WITH_BRAKE").StringValue.Equals("1"))
					return true;
				else
					return false;
			}
			catch(CollectionException)
			{
				// A missing WITH_BRAKE parameter is treated as no brake.
				return false;
			}
		}


        /// <summary>
        /// Turns the motion segments into required operating points for each candidate, adding the
        /// candidate's own motor inertia to each segment's torque.
        /// </summary>
        private void calculateFinalReflections()
        {
            int intSolutionCount = 0;
            float fltReflectedInertia;
            float fltPeakTorquePoint;
            float fltContinuousTorquePoint;

            float fltSysInertia;

            float fltSegmentInertia;
            float fltSysRMSSpeed;
            float fltSysPeakTorque;

            float fltSysMaxSpeed;
            float fltSysMaxTorque;


            float fltSpeedCombined;
            float fltPkTrqCombined;
            int i;
            int j;
            string strInertiaVariable;
            #region calculateFinalReflections
            if (m_objSolution==null)
                throw new SizingException("Data should be fetched from the database first before doing the Final Reflection." +
                    "To do this Call FetchAllSolutions first else there might not be any data present in the source.");
            intSolutionCount = 0;
            fltReflectedInertia = 0;
            fltPeakTorquePoint = 0;
            fltContinuousTorquePoint = 0;
            fltSysInertia = 0;
            fltSegmentInertia = 0;
            fltSysRMSSpeed = 0;
            fltSysPeakTorque = 0;
            fltSysMaxSpeed = 0;
            fltSysMaxTorque = 0;
            fltSpeedCombined = 0;
            fltPkTrqCombined = 0;
            intSolutionCount = m_objSolution.Count;

            // An empty candidate list stops the run here, so doOptimumValidation never sees an
            // empty list.
            if (intSolutionCount == 0)
                throw new SizingException("There is no Motor Drive Combination available.");

            if (m_boolDebug)
                m_objFOWriter.println("<SOLUTIONSCOMPUTE>");

            float fltCycleTime = 0;
            // Cycle-wide sums: the segment's mean square speed times its time (value 4), and the
            // total time. Neither depends on the motor, so they are computed once, before the
            // candidate loop.
            for (j = 0; j < m_intReflectionsCount; j++)
            {
                fltPkTrqCombined = fltPkTrqCombined + findVelocityRMS(m_finalReflections.items(j)) * m_finalReflections.items(j).getSIValue(4);
                fltCycleTime = fltCycleTime + m_finalReflections.items(j).getSIValue(4);
            }

            // The RMS speed is the square root of the per-segment mean squares weighted by the
            // segment times. For 1 s of 0→100 (3333.3) and 3 s at 100 (10000), the result is
            // sqrt(33333.3/4) ≈ 91.3. With no reflections the float division is 0/0, which gives
            // NaN rather than an exception.
            fltSysRMSSpeed = (float)System.Math.Sqrt(fltPkTrqCombined / fltCycleTime);
            this.m_fltTotRMSSpeed = fltSysRMSSpeed;

            for (i = 0; i < intSolutionCount; i++)
            {
                strInertiaVariable = "";
                // A brake selects MOTOR_INERTIA_BRAKE, and the same choice is repeated in every
                // later inertia lookup.
                if (hasBrake())
                {
                    fltSysInertia = ((MotorSolution)m_objSolution[i]).getFloatValue("MOTOR_INERTIA_BRAKE");
                    strInertiaVariable = "MOTORINERTIAWITHBRAKE";
                }
                else
                {
                    fltSysInertia = ((MotorSolution)m_objSolution[i]).getFloatValue("MOTOR_INERTIA");
                    strInertiaVariable = "MOTORINERTIAWITHOUTBRAKE";
                }
                if (m_boolDebug)
                {
                    m_objFOWriter.println("<COMPUTE>");
                    m_objFOWriter.println("<SOLUTIONMOTOR name=\"MOTORNAME\">" + ((MotorSolution)m_objSolution[i]).getStringValue("MOTORMODEL") + "</SOLUTIONMOTOR>");
                    m_objFOWriter.println("<SOLUTIONDRIVE name=\"DRIVENAME\">" + ((MotorSolution)m_objSolution[i]).getStringValue("DRIVEMODEL") + "</SOLUTIONDRIVE>");
                    m_objFOWriter.println("<SOLUTIONMOTORINERTIA name=\"" + strInertiaVariable + "\">" + fltSysInertia + "</SOLUTIONMOTORINERTIA>");
                    m_objFOWriter.println("<REFLECTIONCOMPUTE>");
                }
                // Per-candidate maxima and sums are reset here, so one candidate's values cannot
                // carry into the next.
                fltSysPeakTorque = 0;
                fltSysMaxSpeed = 0;
                m_fltPeakTorque = 0;
                fltPeakTorquePoint = 0;
                fltContinuousTorquePoint = 0;
                m_fltMaxVelocity = 0;
                fltSysMaxTorque = 0;
                fltSpeedCombined = 0;
                for (j = 0; j < m_intReflectionsCount; j++)
                {
                    // Total inertia is the segment value 7 plus the motor inertia.
                    // fltSpeedCombined keeps its maximum, but it is only written to debug output.
                    fltReflectedInertia = m_finalReflections.items(j).getSIValue(7) + fltSysInertia;
                    if (m_boolDebug)
                    {
                        m_objFOWriter.println("<REFLECTIONPARAM>");
                        m_objFOWriter.println("<CALCFINAL name=\"REFLECTIONINERTIA\">" + m_finalReflections.items(j).getSIValue(7) + "</CALCFINAL>");
                        m_objFOWriter.println("<CALCFINAL name=\"TOTALINERTIA\">" + fltReflectedInertia + "</CALCFINAL>");
                    }
                    if (fltSpeedCombined < fltReflectedInertia)
                        fltSpeedCombined = fltReflectedInertia;		// Max Inertia.

                    // The motor inertia times the segment's value 3 (logged as acceleration) is
                    // added to the segment's value 17 for peak and value 18 for continuous. For
                    // example, 0.0002 × 1000 adds 0.2.
                    fltPeakTorquePoint = fltSysInertia * (m_finalReflections.items(j).getSIValue(3)) + m_finalReflections.items(j).getSIValue(17);
                    fltContinuousTorquePoint = fltSysInertia * (m_finalReflections.items(j).getSIValue(3)) + m_finalReflections.items(j).getSIValue(18);
                    if (m_boolDebug)
                    {
                        m_objFOWriter.println("<CALCFINAL name=\"ACCELERATION\">" + m_finalReflections.items(j).getSIValue(3) + "</CALCFINAL>");
                        m_objFOWriter.println("<CALCFINAL name=\"PEAKTOTALTORQUE\">" + fltPeakTorquePoint + "</CALCFINAL>");
                        m_objFOWriter.println("<CALCFINAL name=\"RMSTOTALTORQUE\">" + fltContinuousTorquePoint + "</CALCFINAL>");
                    }
                    // SRMS = SQRT[(t1t1.d1 + t2t2.d2 + t3t3.d3 + ...)/(d1+d2+d3+...)] 
                    // Is an approximated formula and can be used as long as the dwell times
                    //	are small in comparison with cycle time.
                    fltSysPeakTorque = fltSysPeakTorque + (fltContinuousTorquePoint * fltContinuousTorquePoint
                        * m_finalReflections.items(j).getSIValue(4));	// RMS Torque;
                    if (m_boolDebug)
                        m_objFOWriter.println("<CALCFINAL name=\"RMSTORQUE\">" + fltSysPeakTorque + "</CALCFINAL>");

                    // fltSysMaxSpeed sums the segment times (value 4). It is the denominator of
                    // the RMS torque computed after the loop.
                    fltSysMaxSpeed += m_finalReflections.items(j).getSIValue(4);							// summation of all RMS Dwell times.
                    // Picks whichever endpoint speed has the larger magnitude and keeps its sign.
                    // With value 1 = -50 and value 2 = 30 it picks -50, and the comparison below
                    // takes the absolute value.
                    if (System.Math.Abs(m_finalReflections.items(j).getSIValue(1))
                        < System.Math.Abs(m_finalReflections.items(j).getSIValue(2)))
                        fltSysMaxTorque = m_finalReflections.items(j).getSIValue(2);
                    else
                        fltSysMaxTorque = m_finalReflections.items(j).getSIValue(1);

                    // Keeps the largest absolute peak torque over all segments of this candidate.
                    if (System.Math.Abs(m_fltPeakTorque) < System.Math.Abs(fltPeakTorquePoint))
                    {
                        m_fltPeakTorque = System.Math.Abs(fltPeakTorquePoint);
                    }
                    if (System.Math.Abs(m_fltMaxVelocity) < System.Math.Abs(fltSysMaxTorque))
                        m_fltMaxVelocity = System.Math.Abs(fltSysMaxTorque);

                    fltSegmentInertia = m_finalReflections.items(j).getSIValue(7);

                    // Uses only the segment inertia, so the maximum is the same for every
                    // candidate.
                    if (m_fSysInertia < fltSegmentInertia)
                        m_fSysInertia = fltSegmentInertia;

                    if (m_boolDebug)
                        m_objFOWriter.println("</REFLECTIONPARAM>");
                }
                if (m_boolDebug)
                {
                    m_objFOWriter.println("</REFLECTIONCOMPUTE>");
                    m_objFOWriter.println("<REFLECTIONPARAM name=\"MAXINERTIAFORALLSEGMENTS\">" + fltSpeedCombined + "</REFLECTIONPARAM>");
                }

                // For 1 s at 4 and 3 s at 2, the result is sqrt((16·1 + 4·3)/4) = sqrt(7) ≈ 2.65.
                // A zero total time gives 0/0 and so NaN.
                m_fltReqRMS = (float)System.Math.Sqrt(fltSysPeakTorque / fltSysMaxSpeed);
                m_fltPeakSpeed = m_fltMaxVelocity;

                // PeakPoint is the pair (largest speed, peak torque) that validation compares with
                // the peak curve.
                Point objPoint = new Point();
                objPoint.setXYValues(m_fltPeakSpeed, m_fltPeakTorque * SafetyFactorTorque);
                ((PriratorMotorSolution)m_objSolution[i]).PeakPoint = objPoint;

                // ContinuousPoint is the pair (cycle RMS speed, RMS torque) that validation
                // compares with the continuous curve.
                Point objPoint2 = new Point();
                objPoint2.setXYValues(m_fltTotRMSSpeed, m_fltReqRMS * SafetyFactorMaxVelocity);
                ((PriratorMotorSolution)m_objSolution[i]).ContinuousPoint = objPoint2;
                if (m_boolDebug)
                {
                    m_objFOWriter.println("<REFLECTIONPARAM name=\"REQUIREDRMSTORQUE\">" + m_fltReqRMS + "</REFLECTIONPARAM>");
                    m_objFOWriter.println("<REFLECTIONPARAM name=\"RMSVELOCITYFORALLSEGMENTS\">" + m_fltTotRMSSpeed + "</REFLECTIONPARAM>");
                    m_objFOWriter.println("<REFLECTIONPARAM name=\"MAXVELOCITYOFALLSEGMENTS\">" + m_fltPeakSpeed + "</REFLECTIONPARAM>");
                    m_objFOWriter.println("</COMPUTE>");
                }
            }
            if (m_boolDebug)
                m_objFOWriter.println("</SOLUTIONSCOMPUTE>");

            #endregion calculateFinalReflections
        }

		#region "Optimal Search"

		/// <summary>
		/// Fetch all the solutions based on the preferences.
		/// </summary>
		private void fetchAllSolutions()
		{
			throw new DataException("Method not implemented.");
		}

		/// <summary>
		/// Once the solutions have been selected, and ranking applied,
		/// only then this method is to be applied before disyplaying the results.
		/// </summary>
		private void doOptimumValidation()
		{
			// The margins stay strings and are parsed at each use, so a value float.Parse cannot
			// read throws FormatException partway through validation.
			string strDerivePeakPercentage=m_objPref.getParameter("SAFEMARG_PEAK_TORQUE").StringValue;
			string strDeriveContPercentage=m_objPref.getParameter("SAFEMARG_CONT_TORQUE").StringValue;
            string strInertiaRatioPercentage=m_objPref.getParameter("SAFEMARG_RATIO").StringValue;
			string strMaxSpeedPercentage=m_objPref.getParameter("SAFEMARG_SPEED").StringValue;

			// Parsed again later for the inertia check and the InertiaDiff step.
			m_fInertia =float.Parse(strInertiaRatioPercentage);
			if(m_objSolution==null)
				throw new SizingException("The Motor amplifier combination does not exist.");

			Curve objApplPeakCurve=new Curve();
			Curve objApplContCurve = new Curve();
			bool blTorque=false,blSpeed=false,blCont=false;
			bool blDefault=false;
			bool blInertia = false;
			int intSelected = 0;
			bool blDebug=m_boolDebug;
			if(blDebug)
				m_objFOWriter.println("<VALIDATIONS>");
			string motorModel, driveModel;
			float f;
			// Each candidate is checked in build order, and its five flags decide whether it is
			// accepted.
			for(int i0 = 0; i0<m_objSolution.Count; i0++)
			{
				// MotorName, DriveName, DefaultFrequency
				motorModel = ((MotorSolution)m_objSolution[i0]).getStringValue("MOTORMODEL");
				driveModel = ((MotorSolution)m_objSolution[i0]).getStringValue("DRIVEMODEL");
				f = ((MotorSolution)m_objSolution[i0]).getFloatValue("DEFAULT_FREQ");
				// The curve is looked up by the same CURVEFREQUENCY key the candidate was built
				// with.
				objApplPeakCurve = ((MotorSolution)m_objSolution[i0]).PeakCurveCollection.getCurve("CURVEFREQUENCY" + f);
                
				#region "PenultimateValidation"

				#region "Peak Torque"
				if(blDebug)
				{
					m_objFOWriter.println("<VALIDATION>");
					m_objFOWriter.println("<SOLN name=\"MOTORMODEL\">");
					m_objFOWriter.println(motorModel);
					m_objFOWriter.println("</SOLN>");
					m_objFOWriter.println("<SOLN name=\"DRIVEMODEL\">");
					m_objFOWriter.println(driveModel);
					m_objFOWriter.println("</SOLN>");
					m_objFOWriter.println("<SOLN name=\"DEFAULTFREQUENCY\">");
					m_objFOWriter.println(Convert.ToString(f));
					m_objFOWriter.println("</SOLN>");
				}
				if(blDebug)
				{
					m_objFOWriter.println("<CURVES>");
					m_objFOWriter.println("<PEAKCURVE>");
				}
				//				(t11-t)/t < t where t11=new peak torque from curve
				if(objApplPeakCurve.NoOfPoints>0)
				{
					// validateForTSCurve returns the torque the curve gives at the required speed.
					// AvailablePeakPoint pairs that speed with that torque, and it is set only
					// when the curve has points.
					float fltPeakTorqueEst = validateForTSCurve(objApplPeakCurve, ((MotorSolution)m_objSolution[i0]).PeakPoint);
					Point objPointTAvail = new Point();
					objPointTAvail.setXYValues(((MotorSolution)m_objSolution[i0]).PeakPoint.XValue, fltPeakTorqueEst);
					((PriratorMotorSolution)m_objSolution[i0]).AvailablePeakPoint = objPointTAvail;
					if(blDebug)
					{
						for(int j=1;j<=objApplPeakCurve.NoOfPoints;j++)
						{
							m_objFOWriter.println("<POINT>");
							m_objFOWriter.println("(" + objApplPeakCurve.getPoint(j).XValue + "," +
								objApplPeakCurve.getPoint(j).YValue + ")");
							m_objFOWriter.println("</POINT>");
						}
					}
				}
				else
				{
					if(blDebug)
						m_objFOWriter.println("NIL");
				}

				objApplContCurve = ((MotorSolution)m_objSolution[i0]).ContinuousCurveCollection.getCurve("CURVEFREQUENCY" + f);
				if(blDebug)
				{
					m_objFOWriter.println("</PEAKCURVE>");
					m_objFOWriter.println("<CONTINUOUSCURVE>");
				}
				if(objApplContCurve.NoOfPoints>0)
				{
					// Same lookup on the continuous curve, at the RMS speed.
					float fltRMSTorqueEst = validateForTSCurve(objApplContCurve, ((MotorSolution)m_objSolution[i0]).ContinuousPoint);
					Point objPointTAvail = new Point();
					objPointTAvail.setXYValues(((MotorSolution)m_objSolution[i0]).ContinuousPoint.XValue, fltRMSTorqueEst);
					((PriratorMotorSolution)m_objSolution[i0]).AvailableContinuousPoint = objPointTAvail;
					if(blDebug)
					{
						for(int j=1;j<=objApplContCurve.NoOfPoints;j++)
						{
							m_objFOWriter.println("<POINT>");
							m_objFOWriter.println("(" + objApplContCurve.getPoint(j).XValue + "," +
								objApplContCurve.getPoint(j).YValue + ")");
							m_objFOWriter.println("</POINT>");
						}
					}
				}
				else
				{
					if(blDebug)
						m_objFOWriter.println("NIL");
				}
				if(blDebug)
				{
					m_objFOWriter.println("</CONTINUOUSCURVE>");
					m_objFOWriter.println("</CURVES>");
					m_objFOWriter.println("<POINTS>");
					m_objFOWriter.println("<PEAKPOINT>");
					m_objFOWriter.println("(" + ((MotorSolution)m_objSolution[i0]).PeakPoint.XValue + "," + ((MotorSolution)m_objSolution[i0]).PeakPoint.YValue + ")");
					m_objFOWriter.println("</PEAKPOINT>");
					m_objFOWriter.println("<CONTINUOUSPOINT>");
					m_objFOWriter.println("(" + ((MotorSolution)m_objSolution[i0]).ContinuousPoint.XValue + "," + ((MotorSolution)m_objSolution[i0]).ContinuousPoint.YValue + ")");
					m_objFOWriter.println("</CONTINUOUSPOINT>");
					m_objFOWriter.println("<AVAILABLEPEAKPOINT>");
					m_objFOWriter.println("(" + ((PriratorMotorSolution)m_objSolution[i0]).AvailablePeakPoint.XValue + "," + ((PriratorMotorSolution)m_objSolution[i0]).AvailablePeakPoint.YValue + ")");
					m_objFOWriter.println("</AVAILABLEPEAKPOINT>");
					m_objFOWriter.println("<AVAILABLECONTINUOUSPOINT>");
					m_objFOWriter.println("(" + ((PriratorMotorSolution)m_objSolution[i0]).AvailableContinuousPoint.XValue + "," + ((PriratorMotorSolution)m_objSolution[i0]).AvailableContinuousPoint.YValue + ")");
					m_objFOWriter.println("</AVAILABLECONTINUOUSPOINT>");
					m_objFOWriter.println("</POINTS>");
					m_objFOWriter.println("<ACTUALVALIDATION>");
				}
				#endregion
				#region "RMS Torque"
				// The margin is the available torque's headroom in percent. With 10 available and
				// 8 required, (10 − 8)/10 × 100 = 20, which passes a margin of 15 and fails one of
				// 25. A margin of zero or less always adds #PEAKTORQUE#.
				float fltPercentagePeak=0.0f;
				PriratorMotorSolution objCurSoln=(PriratorMotorSolution) m_objSolution[i0];

				float fltRequired=objCurSoln.MinimumPeakTorque;
				float fltAvailable=objCurSoln.AvailablePeakPoint.YValue;
				fltPercentagePeak=float.Parse(strDerivePeakPercentage);
				string strValidation="";
				if(blDebug)
				{
					m_objFOWriter.println("<SAFETYMARGIN>");
				}
				if(fltPercentagePeak>0.0f)
				{
					if((fltAvailable-fltRequired)/fltAvailable*100.0f
						>fltPercentagePeak)
					{
						blTorque=true;
						if(blDebug)
						{
							m_objFOWriter.println("<PEAKTORQUEVALIDATION>");
							m_objFOWriter.println("PEAKTORQUEVALID");
							m_objFOWriter.println("</PEAKTORQUEVALIDATION>");
						}
					}
					else if((fltAvailable-fltRequired)/fltAvailable*100.0f
						<fltPercentagePeak)
					{
						strValidation=strValidation+"#PEAKTORQUE#";
						if(blDebug)
						{
							m_objFOWriter.println("<PEAKTORQUEVALIDATION>");
							m_objFOWriter.println("PEAKTORQUEINVALID");
							m_objFOWriter.println("</PEAKTORQUEVALIDATION>");
						}
					}
				}
				else
				{
					strValidation=strValidation+"#PEAKTORQUE#";
				}
				
				#endregion
				#region "Continuous Torque"
				// Same headroom formula, against RMSTorque. Any result not above the margin,
				// including an equal one, adds #RMSTORQUE#.
				fltRequired=objCurSoln.RMSTorque;
				fltAvailable = objCurSoln.AvailableContinuousPoint.YValue;
				fltPercentagePeak=float.Parse(strDeriveContPercentage);
				if(fltPercentagePeak>0.0f)
				{
					if((fltAvailable-fltRequired)/fltAvailable*100.0f
						>fltPercentagePeak)
					{
						blCont=true;
						if(blDebug)
						{
							m_objFOWriter.println("<RMSTORQUEVALIDATION>");
							m_objFOWriter.println("RMSTORQUEVALID");
							m_objFOWriter.println("</RMSTORQUEVALIDATION>");
						}
					}
					else
					{
						strValidation=strValidation+"#RMSTORQUE#";
						if(blDebug)
						{
							m_objFOWriter.println("<RMSTORQUEVALIDATION>");
							m_objFOWriter.println("RMSTORQUEINVALID");
							m_objFOWriter.println("</RMSTORQUEVALIDATION>");
						}
					}
				}
				else
				{
					strValidation=strValidation+"#RMSTORQUE#";
				}
				#endregion
				#region "Maximum Speed"
				// Same formula against the motor's MAXSPEED. This check has no zero-margin branch.
				fltRequired=objCurSoln.MaxSpeed;
				fltAvailable = objCurSoln.getFloatValue("MAXSPEED");
				fltPercentagePeak=float.Parse(strMaxSpeedPercentage);
				if((fltAvailable-fltRequired)/fltAvailable*100.0f
					>fltPercentagePeak)
				{
					blSpeed=true;
					if(blDebug)
					{
						m_objFOWriter.println("<SPEEDVALIDATION>");
						m_objFOWriter.println("SPEEDVALID");
						m_objFOWriter.println("</SPEEDVALIDATION>");
					}
				}
				else
				{
					strValidation=strValidation+"#SPEED#";
					if(blDebug)
					{
						m_objFOWriter.println("<SPEEDVALIDATION>");
						m_objFOWriter.println("SPEEDINVALID");
						m_objFOWriter.println("</SPEEDVALIDATION>");
					}
				}
				#endregion
				#region "Inertia"
				// Passes when SystemInertia divided by the motor inertia is below the ratio limit.
				// For example, 0.002 / 0.0005 = 4 passes a limit of 5.
				fltRequired=this.SystemInertia;
				if (hasBrake())
					fltAvailable = objCurSoln.getFloatValue("MOTOR_INERTIA_BRAKE");
				else
					fltAvailable = objCurSoln.getFloatValue("MOTOR_INERTIA");
				fltPercentagePeak=float.Parse(strInertiaRatioPercentage);

				if((fltPercentagePeak)>(fltRequired/fltAvailable))
				{
					blInertia=true;
					if (blDebug)
					{
						m_objFOWriter.println("<INERTIAVALIDATION>");
						m_objFOWriter.println("INERTIAVALID");
						m_objFOWriter.println("</INERTIAVALIDATION>");
					}
				}
				else
				{
					strValidation=strValidation+"#INERTIA#";
					if (blDebug)
					{
						m_objFOWriter.println("<INERTIAVALIDATION>");
						m_objFOWriter.println("INERTIAINVALID");
						m_objFOWriter.println("</INERTIAVALIDATION>");
					}
				}
				#endregion
				#region "VELOCITY"
				// m_fltMaxVelocity depends only on the segments, so the value left by the last
				// candidate applies to every candidate. The motor's MAXSPEED must be strictly
				// higher.
				float fltAvMaxSpeed=this.m_fltMaxVelocity * SafetyFactorMaxVelocity;
				float fltMtrMaxSpeed = ((MotorSolution)m_objSolution[i0]).getFloatValue("MAXSPEED");
				if (blDebug)
				{
					m_objFOWriter.println("</SAFETYMARGIN>");
				}
				if(fltAvMaxSpeed<fltMtrMaxSpeed)
				{
					blDefault=true;
					if(blDebug)
					{
						m_objFOWriter.println("<VELOCITYVALIDATION>");
						m_objFOWriter.println("VELOCITYVALID");
						m_objFOWriter.println("</VELOCITYVALIDATION>");
					}
				}
				else
				{

					strValidation=strValidation+"#VELOCITY#";
					if(blDebug)
					{
						m_objFOWriter.println("<VELOCITYVALIDATION>");
						m_objFOWriter.println("VELOCITYINVALID");
						m_objFOWriter.println("</VELOCITYVALIDATION>");
					}
				}
				#endregion

				if(blDebug)
					m_objFOWriter.println("<STATUS>");
				// All five checks must pass for acceptance. A rejected candidate keeps the
				// concatenated tags of its failures, for example #RMSTORQUE##SPEED#.
				if(blTorque && blCont!=false && 
					blSpeed!=false && blInertia!=false && blDefault)
				{
					((PriratorMotorSolution)m_objSolution[i0]).SelectedStatus=1;
					intSelected++;
					if(blDebug)
						m_objFOWriter.println("ACCEPT");
				}
				else
				{
					objCurSoln.ParameterFailed = strValidation;
					((PriratorMotorSolution)m_objSolution[i0]).SelectedStatus = 2;
					if(blDebug)
						m_objFOWriter.println("REJECT");
				}
				if(blDebug)
				{
					m_objFOWriter.println("</STATUS>");
					m_objFOWriter.println("</ACTUALVALIDATION>");
					m_objFOWriter.println("</VALIDATION>");
				}

				// The flags are declared outside the loop, so without this reset a pass from an
				// earlier candidate would count for the next one.
				blTorque=false;
				blSpeed=false;
				blCont=false;
				blInertia = false;
				blDefault=false;
				#endregion
			}
			m_intSelectedCount=intSelected;
			if(blDebug)
				m_objFOWriter.println("</VALIDATIONS>");
			float fltContPercentage;
			float fltInertia ;

			// Every candidate, accepted or not, is copied into m_objFinalFilter by insertion,
			// ordered by ascending SYSTEM_RANK.
			if (m_objSolution.Count > 0)
			{
                float fltPercentagePeak;
                float fltPercentageCont;
                float fltCurPercentagePeak;
                float fltCurPercentageCont;
                float fltMaxInertia;
				// The first candidate seeds the list, and its InertiaRatio is set here because the
				// loop below starts at 1.
				m_objFinalFilter.Add(m_objSolution[0]);

                if (hasBrake())
                    fltMaxInertia = ((PriratorMotorSolution)m_objFinalFilter[0]).getFloatValue("MOTOR_INERTIA_BRAKE");
                else
                    fltMaxInertia = ((PriratorMotorSolution)m_objFinalFilter[0]).getFloatValue("MOTOR_INERTIA");

                // InertiaRatio is SystemInertia over the motor inertia. For example, 0.002 /
                // 0.0005 gives 4.
                float rootInertia = this.SystemInertia / fltMaxInertia;
                ((PriratorMotorSolution)m_objFinalFilter[0]).InertiaRatio = (float)rootInertia;
                // Scanning stops before the first entry with a higher rank, or before an
                // equal-rank entry with smaller inertia. Equal ranks therefore end up in
                // descending inertia, and exact ties stay in arrival order.
                for (int i = 1; i < m_objSolution.Count; i++)
                {
                    fltPercentagePeak = ((PriratorMotorSolution)m_objSolution[i]).getFloatValue("SYSTEM_RANK");
                    if (hasBrake())
                        fltCurPercentagePeak = ((PriratorMotorSolution)m_objSolution[i]).getFloatValue("MOTOR_INERTIA_BRAKE");
                    else
                        fltCurPercentagePeak = ((PriratorMotorSolution)m_objSolution[i]).getFloatValue("MOTOR_INERTIA");

                    int j;
                    for (j = 0; j < m_objFinalFilter.Count; j++)
                    {
                        fltContPercentage = ((PriratorMotorSolution)m_objFinalFilter[j]).getFloatValue("SYSTEM_RANK");
                        if (hasBrake())
                            fltCurPercentageCont = ((PriratorMotorSolution)m_objFinalFilter[j]).getFloatValue("MOTOR_INERTIA_BRAKE");
                        else
                            fltCurPercentageCont = ((PriratorMotorSolution)m_objFinalFilter[j]).getFloatValue("MOTOR_INERTIA");
                        if (fltContPercentage > fltPercentagePeak)
                            break;
                        else
                        {
                            if (fltContPercentage == fltPercentagePeak)
                                if (fltCurPercentageCont < fltCurPercentagePeak)
                                    break;
                        }
                    }
                    // When no break occurred, j equals Count and the candidate is appended.
                    m_objFinalFilter.Insert(j, m_objSolution[i]);

                    // The InertiaRatio is set on the item just inserted at position j.
                    if (hasBrake())
                        fltMaxInertia = ((PriratorMotorSolution)m_objFinalFilter[j]).getFloatValue("MOTOR_INERTIA_BRAKE");
                    else
                        fltMaxInertia = ((PriratorMotorSolution)m_objFinalFilter[j]).getFloatValue("MOTOR_INERTIA");
                    rootInertia = this.SystemInertia / fltMaxInertia;
                    ((PriratorMotorSolution)m_objFinalFilter[j]).InertiaRatio = (float)rootInertia;
                }
			}
			// We need to recreate our motorSoln so that the original contents are sorted out. (.net normalization).
			motorSoln = new PriratorMotorSolution[m_objFinalFilter.Count];
			// RuntimeRank records the SYSTEM_RANK position. getVal adds it to break ties and uses
			// it alone for SYSTEMRANK.
			for (int i = 0; i < m_objFinalFilter.Count; i++)
			{
				motorSoln[i] = (PriratorMotorSolution) m_objFinalFilter[i];
				motorSoln[i].RuntimeRank = i;
			}
			// InertiaDiff is positive when a candidate's ratio is under the configured limit, and
			// negative when it is over.
			fltInertia = float.Parse(strInertiaRatioPercentage);
			for (int i = 0; i < m_objFinalFilter.Count; i++)
			{
				motorSoln[i].InertiaDiff = fltInertia - motorSoln[i].InertiaRatio;
				if (m_fInertiaTot < System.Math.Abs(fltInertia - motorSoln[i].InertiaRatio))
					m_fInertiaTot = System.Math.Abs(fltInertia - motorSoln[i].InertiaRatio);
			}
		}

		/// <summary>
		/// Linearly interpolates the curve's torque at the point's speed, or returns -1 when the
		/// speed falls in no interval.
		/// </summary>
		private float validateForTSCurve(Curve objCurve, Point objPoint)
		{
			float fltRetVal=-1.0f;
			bool blrVal=false;

			float x1 = 0.0f, y1 = 0.0f, x2 = 0.0f, y2 = 0.0f, xInput = 0.0f, yOutput = 0.0f;

			xInput = objPoint.XValue;
			int ptNos = objCurve.NoOfPoints;
			int i = 1;
			#region
			// Points are 1-based. x1 and y1 start at 0, so the first interval runs from (0,0) to
			// point 1.
			while(!blrVal && i<=ptNos)
			{
				x1 = x2;
				y1 = y2;
				x2 = objCurve.getPoint(i).XValue;
				y2 = objCurve.getPoint(i).YValue;
				// Both bounds are strict, so a speed exactly equal to a curve point's speed does
				// not match that interval, and the scan moves on.
				if(xInput > x1 && xInput<x2)
					blrVal=true;
				else
					i++;
			}
			#endregion
			if(i<=ptNos)
			{
				// With points (1000, 5) and (3000, 3) and a speed of 2000, the result is (3 −
				// 5)(2000 − 1000)/2000 + 5 = 4.
				yOutput = xInput;
				// Two points at the same speed would divide by zero, so the upper point's torque
				// is used instead.
				if(x2==x1)
					yOutput = y2;
				else
					yOutput = ((y2 - y1) * (yOutput - x1)) / (x2 - x1) + y1;
				fltRetVal=yOutput;
			}
			return fltRetVal;
		}

		/// <summary>
		/// Combines the velocity Profile segment wise and returns the final combined segment wise values.
		/// </summary>
		/// <param name="objSegment">The Velociy Profile Segment</param>
		/// <returns>float Combine value</returns>
		public virtual float findVelocityRMS(Segment objSegment)
		{
			// Returns the mean square speed of one segment. calculateFinalReflections weights this
			// by segment time to get the cycle RMS speed.
			float fltCombined=0.0f;
			float fltSegMaxSpeed=0.0f;
			float fltSegMixSpeed=0.0f;
			fltSegMaxSpeed=objSegment.getSIValue(2);
			fltSegMixSpeed=objSegment.getSIValue(1);

			// The CurveType must match one of the exact strings below. Any other type returns 0
			// and adds nothing to the cycle sum.
			if(objSegment.CurveType.Equals("CURVE_LINEAR"))
			{
				// This is the mean of v² over a straight ramp between the two endpoint speeds.
				// From 0 to 100 it gives 10000/3 ≈ 3333.3.
				fltCombined=(fltSegMaxSpeed*fltSegMaxSpeed + fltSegMixSpeed*fltSegMixSpeed +
					fltSegMaxSpeed*fltSegMixSpeed)/3.0f;
			}
			else if(objSegment.CurveType.Equals("CURVE_S_1_4"))
			{
				// The S-curve types scale the linear-ramp value by a fixed factor per type.
				fltCombined=(float) ((fltSegMaxSpeed*fltSegMaxSpeed + fltSegMixSpeed*fltSegMixSpeed +
					fltSegMaxSpeed*fltSegMixSpeed)/3.0f*1.088435);
			}
			else if(objSegment.CurveType.Equals("CURVE_S_5_8"))
			{
				fltCombined=(float) ((fltSegMaxSpeed*fltSegMaxSpeed + fltSegMixSpeed*fltSegMixSpeed +
					fltSegMaxSpeed*fltSegMixSpeed)/3.0f*1.23416);
			}
			else if(objSegment.CurveType.Equals("CURVE_S_FULL"))
			{
				fltCombined=(float) ((fltSegMaxSpeed*fltSegMaxSpeed + fltSegMixSpeed*fltSegMixSpeed +
					fltSegMaxSpeed*fltSegMixSpeed)/3.0f*1.33333);
			}
			return fltCombined;
		}

		/// <summary>
		/// Motor torque and speeds has to be calculated for the same reflection curve
		/// and also for the same default inertia. The filter cases like RMS Torque
		/// and Speed depends on such things and hence special treatment has been given
		/// definig this function.  Must be defined in MotorSelector.
		/// 
		/// Also this filtering must be an interaction from the UI. The arguments should be 
		/// the motor amplifier solution array index.
		/// </summary>
		/// <param name="arrSoln"></param>
		private float getVal(PriratorMotorSolution[] arrSoln, int i0, string s0)
		{
			// Builds the sort key for one array element under the given criterion name.
			PriratorMotorSolution solnDt = arrSoln[i0];
			float fltVal = -1.0f;
			// The value is scaled by 10000 before RuntimeRank is added, so equal values sort by
			// SYSTEM_RANK position. For example, 1.5 at rank 3 gives 15003.
			if(s0.Equals("CONTINUOUSTORQUE"))
				fltVal = solnDt.getFloatValue("CONTINUOUS_TORQUE") * 10000.0f + solnDt.RuntimeRank;
			else
				if(s0.Equals("PEAKTORQUE"))
					fltVal = solnDt.getFloatValue("PEAK_TORQUE") * 10000.0f + solnDt.RuntimeRank;
				else
					if(s0.Equals("MAXSPEED"))
					fltVal = solnDt.getFloatValue("MAXSPEED") * 10000.0f + solnDt.RuntimeRank;
				else
					if(s0.Equals("INERTIARATIO"))
				{
					// The inertia ratio is used without a RuntimeRank tie-break.
					fltVal = solnDt.InertiaRatio;
				}
				else
					if (s0.Equals("SYSTEMRANK"))
						fltVal = solnDt.RuntimeRank;

			// An unrecognised criterion gives -1 for every element, so the sort leaves the order
			// in an unspecified arrangement without throwing.
			return fltVal;
		}

		/// <summary>
		/// Sorts the array in place in ascending key order, using a middle-element pivot and
		/// recursion on both partitions.
		/// </summary>
		private void fastSort(PriratorMotorSolution[] m, int low, int hig, string strParam)
		{
			int i=low;
			int j=hig;
			float x;
			if(hig>low)
			{
				x = -1.0f;
				// The pivot value is captured once, so swaps do not change the value the
				// partitions are compared against.
				x=getVal(m, (low+hig)/2, strParam);
				
				do
				{
					while(i<hig &&  getVal(m, i, strParam) <x)i++;
					while(j>low && getVal(m, j, strParam) >x ) j--;
					// After a swap both indexes advance, so the loop ends once they cross.
					if(i<=j)
					{
						swap(m,i,j);
						i++;j--;
					}
				}while(i<=j);
				// Only ranges with more than one element recurse.
				if(low<j) fastSort(m,low,j, strParam);
				if(i<hig) fastSort(m,i,hig, strParam);
			}
		}

		/// <summary>
		/// Element swap used by fastSort and by the string swap below.
		/// </summary>
		private void swap(PriratorMotorSolution[] m,int i, int j)
		{
			PriratorMotorSolution illym;
			illym=m[i];
			m[i]=m[j];
			m[j]=illym;
		}

		private void swap(string[] m,int i, int j)
		{
			string illym;
			illym=m[i];
			m[i]=m[j];
			m[j]=illym;
			// Swapping motorSoln alongside the key array keeps the two parallel when both have the
			// same length. This requires them to have the same order when the sort starts.
			if (motorSoln != null && motorSoln.Length == m.Length)
				swap(motorSoln, i, j);
		}

		/// <summary>
		/// Sort the solution on given parameter - There is no explicit get. When get is required
		/// you have to call the PriratorMotorSolution.getFloatValue(strParam);
		/// </summary>
		/// <param name="strCriteria">the criteria on which solutions are to be sorted</param>
		public virtual void sort(string strCriteria)
		{
			// MOTORDRIVE sorts keys built as DrivePN-MotorPN. Each key swap is mirrored into
			// motorSoln, so the solutions follow their keys.
			if(strCriteria.Equals("MOTORDRIVE"))
			{
				string[] strMotorDrive = new string[motorSoln.Length];
				for(int i=0;i<motorSoln.Length;i++)
				{
					PriratorMotorSolution z = motorSoln[i];
					strMotorDrive[i] = z.DrivePN + "-" + z.MotorPN;
				}
				// The key array is built from motorSoln's current order, which the parallel swap
				// depends on.
				sortDriveMotor(strMotorDrive, 0, strMotorDrive.Length - 1);
			}
			else
				fastSort(motorSoln, 0, motorSoln.Length - 1, strCriteria);
		}

		/// <summary>
		/// Sorts strings by ordinal character codes with the same partition scheme as fastSort.
		/// Uppercase letters therefore sort before lowercase, and a space before '-'.
		/// </summary>
		public virtual void sortDriveMotor(string[] m, int low, int hig)
		{
			int i=low;
			int j=hig;
			string x;
			if(hig>low)
			{
				// The middle element is the pivot, and it is compared against both ends.
				x=m[(low+hig)/2];
				
				do
				{
					while(i<hig && string.CompareOrdinal(m[i], x) <0)i++;
					while(j>low && string.CompareOrdinal(m[j], x) >0 ) j--;
					if(i<=j)
					{
						swap(m,i,j);
						i++;j--;
					}
				}while(i<=j);
				if(low<j) sortDriveMotor(m,low,j);
				if(i<hig) sortDriveMotor(m,i,hig);
			}
		}
		#endregion

		#region "Database Access"
		private void ensureDalConnection()
		{
		}

		private void closeDalConnection()
		{
		}
		#endregion

		#endregion
		#region "Test Methods"

		/// <summary>
		/// A standalone check of sortDriveMotor on sample keys. It never calls ComputeSolutions, so
		/// motorSoln is null and no parallel swap occurs.
		/// </summary>
		[STAThread]
		public static void Main(string[] a)
		{
			string[] str =	{
								"UNI 2202-NT-355",
								"En-214-NT-355",
								"En-208-NT-355",
								"UNI 2201-NT-345",
								"En-214-NT-345",
								"En-208-NT-345",
								"Eb/i-205-NT-345",
								"UNI 2201-NT-330",
								"En-208-NT-330",
								"Eb/i-205-NT-330"
							} ;
			PriratorMotorSelector ms = new PriratorMotorSelector();
			// Under ordinal order, "Eb/i-205-NT-330" comes first, because 'E' sorts before 'U' and
			// 'b' before 'n', and the lines starting with "UNI 2201" come last.
			ms.sortDriveMotor(str, 0, str.Length - 1);
			for(int i=0;i<str.Length;i++)
				System.Console.Out.WriteLine(str[i]);
		}
		#endregion

	}
}
