/*
 * Turns a motion profile and a linear load's mass and thrust into one reflection record per
 * segment. Load parameters assigned through LoadParameters and a profile assigned through
 * MotionProfile must both be in place before computeReflections runs, or it throws a
 * SizingException. For each segment it copies velocities, acceleration, time and displacement into
 * numbered SI slots. It then adds the segment's own mass and thrust, taken as zero when the
 * segment has no load, to the load-wide values. It also stores the average velocity, curve type
 * and jerk percentage, and the resulting LinearReflections keeps the records in profile order.
 */
using sellaro.motionprofile;
using sellaro.exception;
using sellaro.units;

namespace sellaro.sizing
{
    /// <summary>
    /// This class handles all the linear motor specific variables and 
    /// has methods to process and interface with the motion function. It extends the generic 
    /// Load class.
    /// </summary>
    public class LinearLoad : Load
    {

        //class variables
        private LinearLoadParameter m_LoadParam;
        /// <summary>
        /// This becomes true only in the LoadParameters setter; until then the getter rebuilds a
        /// parameter object from the table on every read.
        /// </summary>
        private bool bSetParameters = false;


        public override MotionProfile MotionProfile
        {
            set
            {
                m_objMotionProfile = value;

                // This flag is the only thing computeReflections checks to confirm that a profile
                // exists.
                bMotionProfileSet = true;
            }
        }

        /// <summary> The number load specific parameters returned.</summary> 
        public override int ParameterCount
        {
            get
            {
                // This returns 0 until load parameters are assigned and 3 afterward, which matches
                // the three table entries (load type, load, thrust) that the setter writes.
                if (! bInputReflectionsSet)
                {
                    return 0;
                }
                else
                {
                    return 3;
                }
            }

        }

        /// <summary> Returns  linear  load parameters </summary>
        /// <returns>  defining lin load params
        /// </returns>
        public virtual LinearLoadParameter LoadParameters
        {

            get
            {
                if (bSetParameters)
                {
                    return m_LoadParam;
                }
                else
                {
                    // The object is rebuilt from the THRUST and LOAD table entries with their unit
                    // IDs, so the load type is not carried over and each read yields a new
                    // instance.
                    LinearLoadParameter lp = new LinearLoadParameter();
                    lp.setThrust(((Parameter)m_objHashLoadParameters[LinearLoadParameter.THRUST]).FloatValue, ((Parameter)m_objHashLoadParameters[LinearLoadParameter.THRUST]).UnitID);
                    lp.setLoad(((Parameter)m_objHashLoadParameters[LinearLoadParameter.LOAD]).FloatValue, ((Parameter)m_objHashLoadParameters[LinearLoadParameter.LOAD]).UnitID);
                    return lp;
                }
            }

            set
            {
                m_LoadParam = value;

                // The setter keeps the given object and also mirrors its load type, mass and
                // thrust into the parameter table under their own names, replacing any earlier
                // entries.
                Parameter loadtype = new Parameter(LinearLoadParameter.LOAD_TYPE, Parameter.TEXTPARAM, value.getloadType(), -1, -1, -1, true);
                Parameter load = new Parameter(LinearLoadParameter.LOAD, Parameter.NUMERICPARAM, "", value.getLoad(), value.LoadUnit, UnitSelection.MASS, true);
                Parameter thrust = new Parameter(LinearLoadParameter.THRUST, Parameter.NUMERICPARAM, "", value.getThrust(), value.ThrustUnit, UnitSelection.FORCE, true);

                m_objHashLoadParameters[loadtype.Name] = loadtype;
                m_objHashLoadParameters[load.Name] = load;
                m_objHashLoadParameters[thrust.Name] = thrust;

                // Both flags are raised together, so computeReflections may proceed and the getter
                // returns the stored object instead of rebuilding one.
                bInputReflectionsSet = true;
                bSetParameters = true;


            }

        }

        /// <summary>  computeReflections() for Load uses methods to do motor specific
        /// calculations and builds the reflections for the drive design environment.
        /// The reflections contain velocities, thrust and other details of the type of ref  
        /// generated for the load as well as steps in the profile for which the ref.
        /// are generated.
        /// 
        /// </summary>
        public override void computeReflections()
        {
            // Load parameters are checked first, so when both inputs are missing only the
            // load-parameter error is reported.
            if (!bInputReflectionsSet)
            {
                throw new SizingException("Please call setLoadParameters prior to computeReflections().");
            }
            if (!bMotionProfileSet)
            {
                throw new SizingException("Please call setMotionProfile prior to computeReflections().");
            }

            int count = 0;
            count = m_objMotionProfile.Count;
            sellaro.motionprofile.MotionSegment m_MotionSegment = null;
            // A fresh container sized to the segment count replaces any earlier output on each
            // call, so setSegment's insert at index k appends in order. The profile is read with
            // indices 1 through count, while records are stored at 0 through count-1.
            m_outputReflections = new LinearReflections(count);

            for (int k = 0; k < count; k++)
            {
                SegmentLinearReflections m_SegmentLinearReflections = new SegmentLinearReflections();

                //Store the motion profile data in a MotionSegment instance
                m_MotionSegment = m_objMotionProfile.getSegment(k + 1);
                float qinitvel = (float)m_MotionSegment.getSIValue(MotionSegment.INITIAL_VELOCITY);

                // The slot numbers are 1 initial velocity, 2 final velocity, 3 acceleration, 4
                // time, 5 displacement, 6 average velocity, 7 mass, 8 thrust, 9 jerk percentage,
                // 10 peak thrust and 11 RMS thrust.
                m_SegmentLinearReflections.setSIValue(1, qinitvel);


                float qfinalvel = (float)m_MotionSegment.getSIValue(MotionSegment.FINAL_VELOCITY);

                m_SegmentLinearReflections.setSIValue(2, qfinalvel);


                float qdisp = (float)m_MotionSegment.getSIValue(MotionSegment.DISPLACEMENT);

                m_SegmentLinearReflections.setSIValue(5, qdisp);

                float qacc = (float)m_MotionSegment.getSIValue(MotionSegment.ACCELERATION);

                m_SegmentLinearReflections.setSIValue(3, qacc);

                float qtime = (float)m_MotionSegment.getSIValue(MotionSegment.TIME);

                m_SegmentLinearReflections.setSIValue(4, qtime);

                float qloadmass;

                // A segment without its own load contributes zero, and the load-wide mass is added
                // either way. For example, a 2 kg segment load plus a 5 kg load stores 7 in slot
                // 7.
                if (m_MotionSegment.Load == null)
                {
                    qloadmass = 0.0f;
                }
                else
                {
                    qloadmass = ((LinearLoadParameter)m_MotionSegment.Load).SILoad;
                }
                qloadmass = qloadmass + LoadParameters.SILoad;

                m_SegmentLinearReflections.setSIValue(7, qloadmass);


                qloadmass = 0.0f;

                float qaThrust;
                if (m_MotionSegment.Load == null)
                {
                    qaThrust = 0.0f;
                }
                else
                {
                    qaThrust = ((LinearLoadParameter)m_MotionSegment.Load).SIThrust;
                }

                // The segment's average thrust and the load's thrust are summed into slot 8.
                qaThrust = qaThrust + LoadParameters.SIThrust;

                m_SegmentLinearReflections.setSIValue(8, qaThrust);

                qaThrust = 0.0f;

                float qpThrust;

                if (m_MotionSegment.Load == null)
                {
                    qpThrust = 0.0f;
                }
                else
                {
                    qpThrust = ((LinearLoadParameter)m_MotionSegment.Load).PeakSIThrust;
                }
                // Both the peak slot and the RMS slot add the load's plain SIThrust to the
                // segment's peak or RMS value.
                qpThrust = qpThrust + LoadParameters.SIThrust;

                m_SegmentLinearReflections.setSIValue(10, qpThrust);

                qpThrust = 0.0f;

                float qrmsThrust;

                if (m_MotionSegment.Load == null)
                {
                    qrmsThrust = 0.0f;
                }
                else
                {
                    qrmsThrust = ((LinearLoadParameter)m_MotionSegment.Load).RMSSIThrust;
                }
                qrmsThrust = qrmsThrust + LoadParameters.SIThrust;
                m_SegmentLinearReflections.setSIValue(11, qrmsThrust);

                qrmsThrust = 0.0f;

                //Set Speed data to hash
                float qvelocity = (qfinalvel + qinitvel) / 2;
                // This is the plain mean of the two velocities, so 0 and 2 m/s store 1 m/s.
                m_SegmentLinearReflections.setSIValue(6, qvelocity);

                m_SegmentLinearReflections.CurveType = m_MotionSegment.CurveType;
                // The jerk percentage is read by string key rather than through a MotionSegment
                // constant.
                m_SegmentLinearReflections.setSIValue(9, m_MotionSegment.getSIValue("JERK_PERCENTAGE"));

                ((LinearReflections)m_outputReflections).setSegment(k, m_SegmentLinearReflections);

            }//for
        }

        /// <summary> Initializes any parameteres present in a load to default values because the other values
        /// could be dependent on the values passed through this.
        /// </summary>
        protected internal override void initializeParameters()
        {

            Parameter objPLoadtype = new Parameter(LinearLoadParameter.LOAD_TYPE, Parameter.TEXTPARAM, "LinearLoad", -1, 1, -1, true);
            // Thrust and load start at 0 in their default units until a caller assigns
            // LoadParameters.
            Parameter objPThrust = new Parameter(LinearLoadParameter.THRUST, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.FORCE), UnitSelection.FORCE, false);
            Parameter objPLoad = new Parameter(LinearLoadParameter.LOAD, Parameter.NUMERICPARAM, "", 0, UnitSelection.getDefaultUnitID(UnitSelection.MASS), UnitSelection.MASS, false);

            setParameter(objPLoadtype.Name, objPLoadtype);
            setParameter(objPThrust.Name, objPThrust);
            setParameter(objPLoad.Name, objPLoad);

            objPLoadtype = null;
            objPThrust = null;
            objPLoad = null;
        }


    }
}
