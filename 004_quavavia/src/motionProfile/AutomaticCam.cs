/*
 * Turns a cam description into a chain of motion segments. The cam's share of the master axis is
 * cut into equal slices, and a slave-to-master ratio is computed at each slice end from one of
 * five shape formulas. Each slice then becomes a segment whose velocity changes linearly between
 * its two end ratios. The constructor registers the inputs; ComputeProfile runs
 * resolveintosegments, which snapshots them through getAutoCamData, derives a cam height and calls
 * one shape method. Every shape method resets the shared peak fields, tracks peaks while slicing,
 * and finally overwrites the end ratio and cam height with measured values.
 */
using System;
using sellaro.motionprofile;
using sellaro.sizing;
using sellaro.units;

namespace quavavia.motionProfile
{
    /// <summary>
    /// Segments are generated from the registered parameters; the distance, ratio and peak fields
    /// below are scratch state that hold meaningful values only after a ComputeProfile run.
    /// </summary>
    public class AutomaticCam : IndexingProfile
    {
        /// <summary>
        /// Keys used both when initialize registers the parameters and when getAutoCamData reads
        /// them back. CAM_TYPE and CAM_SHAPE are compared as digit strings; the others are read as
        /// numbers.
        /// </summary>
        public const string CAM_TYPE = "CAM_TYPE";
        public const string CAM_SHAPE = "CAM_SHAPE";
        /// <summary>
        /// Read by Count through Int32.Parse, so a stored string that is not a plain integer throws
        /// FormatException there.
        /// </summary>
        public const string NO_OF_SEGMENTS = "NO_OF_SEGMENTS";
        public const string CAM_HEIGHT = "CAM_HEIGHT";
        public const string START_RATIO = "START_RATIO";
        /// <summary>
        /// Master length of a whole cycle; any excess over CAM_MASTER_DISTANCE becomes a
        /// constant-ratio lead-in segment ahead of the cam slices.
        /// </summary>
        public const string CYCLE_MASTER_DISTANCE = "CYCLE_MASTER_DISTANCE";
        /// <summary>
        /// Master length over which the shape is spread and split into NO_OF_SEGMENTS equal slices.
        /// It is a divisor throughout, so zero yields infinite or NaN ratios rather than an
        /// exception.
        /// </summary>
        public const string CAM_MASTER_DISTANCE = "CAM_MASTER_DISTANCE";
        /// <summary>
        /// Converts ratios into slave velocities and slice lengths into segment times; like the cam
        /// distance, it must be nonzero.
        /// </summary>
        public const string MASTER_VELOCITY = "MASTER_VELOCITY";
        /// <summary>
        /// Slave stroke: it sets the cam height and decides whether the peak search looks for a
        /// maximum or a minimum.
        /// </summary>
        public const string TOT_SLAVE_DISTANCE = "TOT_SLAVE_DISTANCE";
        public const string END_RATIO = "END_RATIO";
        /// <summary>
        /// Sentinels for the running peak searches. A maximum search starts at MAX_NEGATIVE and a
        /// minimum search at MAX_POSITIVE, so the first ratio inside that range replaces them.
        /// </summary>
        private const float MAX_NEGATIVE = -9.999999E+06f;
        private const float MAX_POSITIVE = 9.999999E+06f;

        /// <summary>
        /// Static, so one unit table is shared by every instance; getSIDefault reads entries from
        /// it by index.
        /// </summary>
        private static UnitEntity m_objEntity = (new UnitEntity());
        private string Cam_Shape, Cam_Type;
        /// <summary>
        /// In a C# multi-declarator only the last name takes the initializer: m_EndRatio starts at
        /// -999 and the other floats at 0 until getAutoCamData overwrites them.
        /// </summary>
        private float m_NoOfSegments, m_CycleMasterDis, m_CamMasterDis, m_MasterVelocity, m_TotSlaveDis, m_CamHeight, m_StartRatio, m_EndRatio = -999;
        /// <summary>
        /// Shared by all five shape methods; each resets them before slicing, so values from a
        /// previous run never leak into the next.
        /// </summary>
        private float vPositivePeakRatio = MAX_NEGATIVE, vNegativePeakRatio = 0, vPeakRatio = MAX_NEGATIVE;

        /// <summary>
        /// Returns the copy cached by the last getAutoCamData call, not the live parameter; it is 0
        /// before the first ComputeProfile.
        /// </summary>
        public virtual float CycleMasterDist
        {
            get
            {
                return m_CycleMasterDis;
            }
        }

        public virtual float CamMasterDist
        {
            get
            {
                return m_CamMasterDis;
            }
        }

        /// <summary>
        /// Re-parses NO_OF_SEGMENTS on every read. This counts cam slices only, not the optional
        /// lead-in.
        /// </summary>
        public override int Count
        {
            get
            {
                string count = (getParameter(NO_OF_SEGMENTS).StringValue);
                int cnt = Int32.Parse(count);
                return cnt;
            }
        }

        /// <summary>
        /// Cam slices plus one lead-in when the cached cycle and cam distances differ. Example: 8
        /// slices, cycle 360, cam 300 gives 9 segments, a 60-unit lead-in followed by eight
        /// 37.5-unit slices.
        /// </summary>
        public virtual int TotalSegmentsCount
        {
            get
            {
                int tot_seg_count = this.Count;
                if (m_CycleMasterDis != m_CamMasterDis)
                    tot_seg_count++;
                return tot_seg_count;
            }
        }

        /// <summary>
        /// Registration has to happen here so that the parameter lookups in Count and
        /// getAutoCamData find every key.
        /// </summary>
        public AutomaticCam()
        {
            initialize();
        }

        /// <summary>
        /// The two selector parameters use the short Parameter constructor; the eight numeric ones
        /// use the long form with the same trailing arguments. Only NO_OF_SEGMENTS gets a 3 as its
        /// second argument.
        /// </summary>
        private void initialize()
        {
            Parameter objParam1 = new Parameter(CAM_TYPE, 0, "");
            Parameter objParam2 = new Parameter(CAM_SHAPE, 0, "");
            Parameter objParam3 = new Parameter(NO_OF_SEGMENTS, 3, "", 0.0f, 0, 0, true);
            Parameter objParam4 = new Parameter(CAM_HEIGHT, 2, "", 0.0f, 0, 0, true);
            Parameter objParam5 = new Parameter(START_RATIO, 2, "", 0.0f, 0, 0, true);
            Parameter objParam6 = new Parameter(CYCLE_MASTER_DISTANCE, 2, "", 0.0f, 0, 0, true);
            Parameter objParam7 = new Parameter(CAM_MASTER_DISTANCE, 2, "", 0.0f, 0, 0, true);
            Parameter objParam8 = new Parameter(MASTER_VELOCITY, 2, "", 0.0f, 0, 0, true);
            Parameter objParam9 = new Parameter(TOT_SLAVE_DISTANCE, 2, "", 0.0f, 0, 0, true);
            Parameter objParam10 = new Parameter(END_RATIO, 2, "", 0.0f, 0, 0, true);

            // Each key is stored under the same constant that getAutoCamData reads, so renaming
            // one constant needs no other change.
            setParameter(CAM_TYPE, objParam1);
            setParameter(CAM_SHAPE, objParam2);
            setParameter(NO_OF_SEGMENTS, objParam3);
            setParameter(CAM_HEIGHT, objParam4);
            setParameter(START_RATIO, objParam5);
            setParameter(CYCLE_MASTER_DISTANCE, objParam6);
            setParameter(CAM_MASTER_DISTANCE, objParam7);
            setParameter(MASTER_VELOCITY, objParam8);
            setParameter(TOT_SLAVE_DISTANCE, objParam9);
            setParameter(END_RATIO, objParam10);

            objParam1 = null;
            objParam2 = null;
            objParam3 = null;
            objParam4 = null;
            objParam5 = null;
            objParam6 = null;
            objParam7 = null;
            objParam8 = null;
            objParam9 = null;
            objParam10 = null;
        }

        /// <summary>
        /// All the work happens in resolveintosegments; calling this again recomputes from the
        /// current parameter values.
        /// </summary>
        public override void ComputeProfile()
        {
            resolveintosegments();
        }

        private void computeIndexing()
        {
        }


        /// <summary>
        /// Chooses a shape, derives the cam height h from the slave stroke S and cam length L, then
        /// delegates the slicing.
        /// </summary>
        public override void resolveintosegments()
        {
            // Must run first, because every branch below reads the fields it fills.
            getAutoCamData();

            // Shape codes "0" to "4" select triangular, sinusoidal, mod-trap, mod-sine and
            // trapezoidal; any other code adds no segments. Type "0" is a single rise-and-return
            // lobe and "1" a positive lobe followed by a negative one; other type codes keep the
            // CAM_HEIGHT value.
            if (Cam_Shape.Equals("0"))
            {
                //	*************** Triangular Cam **********************

                if (Cam_Type.Equals("0"))
                    m_CamHeight = 2 * m_TotSlaveDis / m_CamMasterDis;
                else if (Cam_Type.Equals("1"))
                    m_CamHeight = 4 * m_TotSlaveDis / m_CamMasterDis;
                // The triangle's area equals the stroke. Type 0 spans the whole cam, so h = 2S/L
                // (S 100, L 200 gives 1.0). Type 1 holds the stroke in a half-width positive lobe,
                // so h = 4S/L (2.0). This end ratio is the apex used at the exact midpoint in
                // computeTriangularCam.
                m_EndRatio = m_CamHeight + m_StartRatio;

                computeTriangularCam();
            }
            else if (Cam_Shape.Equals("1"))
            {
                //	*************** Sinusoidal Cam **********************

                if (Cam_Type.Equals("0"))
                {
                    // The area under h·sin across the cam is 2hL/π, so h = Sπ/(2L); S 100 and L
                    // 200 give about 0.785.
                    m_CamHeight = m_TotSlaveDis * (float)Math.PI / (2 * m_CamMasterDis);
                }
                else if (Cam_Type.Equals("1"))
                {
                    // Type 1 spans a full sine period and its positive half has area hL/π, so h =
                    // Sπ/L, twice the type 0 height.
                    m_CamHeight = 2 * m_TotSlaveDis * (float)Math.PI / (2 * m_CamMasterDis);
                }

                // computeSinusoidalCam does not read this value and replaces it after slicing.
                m_EndRatio = m_CamHeight + m_StartRatio;
                computeSinusoidalCam();
            }
            else if (Cam_Shape.Equals("2"))
            {
                //	*************** Mod Trap Cam **********************

                if (Cam_Type.Equals("0"))
                    m_CamHeight = 2 * (m_TotSlaveDis / m_CamMasterDis);
                else if (Cam_Type.Equals("1"))
                    m_CamHeight = 4 * (m_TotSlaveDis / m_CamMasterDis);

                // No end ratio is set for this shape. The height feeds only the type 1 formula;
                // type 0 scales by the remaining stroke instead.
                computeModTrapCam();
            }
            else if (Cam_Shape.Equals("3"))
            {
                //	*************** Mod Sine Cam **********************

                if (Cam_Type.Equals("0"))
                    m_CamHeight = 2 * (m_TotSlaveDis / m_CamMasterDis);
                else if (Cam_Type.Equals("1"))
                    m_CamHeight = 4 * (m_TotSlaveDis / m_CamMasterDis);

                // As with mod-trap, the height matters only for type 1 slicing.
                computeModSineCam();
            }
            else if (Cam_Shape.Equals("4"))
            {
                //	*************** Trapazoidal Cam **********************

                if (Cam_Type.Equals("0"))
                    m_CamHeight = 2 * (m_TotSlaveDis / m_CamMasterDis);
                else if (Cam_Type.Equals("1"))
                    m_CamHeight = 4 * (m_TotSlaveDis / m_CamMasterDis);

                // Same height rule as the other shaped cams; computeTrapCam uses it only for type
                // 1.
                computeTrapCam();
            }
        }

        /// <summary>
        /// Snapshots every parameter into fields. Later steps read only these copies, so a
        /// parameter changed mid-run takes effect at the next ComputeProfile.
        /// </summary>
        private void getAutoCamData()
        {
            Cam_Shape = (getParameter(CAM_SHAPE).StringValue);
            Cam_Type = (getParameter(CAM_TYPE).StringValue);
            // Held as a float so that L / N below is float division, not integer division.
            m_NoOfSegments = this.Count;
            m_CycleMasterDis = (getSIValue(CYCLE_MASTER_DISTANCE));
            m_CamMasterDis = (getSIValue(CAM_MASTER_DISTANCE));
            m_MasterVelocity = (getSIValue(MASTER_VELOCITY));
            m_TotSlaveDis = (getSIValue(TOT_SLAVE_DISTANCE));
            m_CamHeight = getSIValue(CAM_HEIGHT);
            m_StartRatio = getSIValue(START_RATIO);
            m_EndRatio = getSIValue(END_RATIO);
        }

        /// <summary>
        /// Piecewise-linear ratio: one ramp up and back for type 0, or up, down through the start
        /// ratio and back for type 1. The ratio is sampled at each slice end.
        /// </summary>
        private void computeTriangularCam()
        {
            MotionSegment objMotSegRef = null;

            float m_SegmentsLen;
            
            // Lead-in length, which is 0 when the two distances match. It is also the offset
            // subtracted from dis1 to get the position inside the cam.
            float tmp = m_CycleMasterDis - m_CamMasterDis;
            
            // os is the master position at the start of the current slice, beginning at the end of
            // the lead-in; dis1 is the slice end.
            float os = tmp, dis1, tmp1, Ve1 = 0, Ve2 = 0, d, Ve1_1, VeDif, camVe;
            // PrevRatio hands each slice's end ratio to the next slice's start, so adjoining
            // segments share a velocity.
            float ratio1 = 0, PrevRatio = m_StartRatio, ratio2 = 0, m_Velocity = 0, m_MasterDist = 0;
            int inc;

            float m_tmp;
            // Positive strokes search for the largest ratio and negative ones for the smallest, so
            // the sentinel starts at the opposite extreme.
            if (m_TotSlaveDis > 0)
                vPeakRatio = MAX_NEGATIVE;
            else
                vPeakRatio = MAX_POSITIVE;
            m_tmp = 0f;
            vPositivePeakRatio = MAX_NEGATIVE;
            vNegativePeakRatio = MAX_POSITIVE;

            // Includes the lead-in slice when there is one.
            m_SegmentsLen = TotalSegmentsCount ;
            for (inc = 0; inc < m_SegmentsLen; inc++)
            {
                // A static profile-type setting picks the segment class; both classes are filled
                // identically below.
                if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
                    objMotSegRef = new LinearSegment();
                else
                    objMotSegRef = new RotarySegment();

                // Only the first iteration can be the lead-in. It holds the start ratio constant,
                // so displacement is length × ratio and acceleration comes out 0.
                if (m_CycleMasterDis != m_CamMasterDis && inc == 0)
                {
                    tmp1 = tmp;
                    ratio2 = m_StartRatio;
                    ratio1 = m_StartRatio;
                    m_tmp = tmp1 * ratio2;
                }
                else
                {
                    // Each cam slice is L/N long. dis1 is a running float sum, so it can miss
                    // exact quarter and half points by a rounding error.
                    dis1 = os + m_CamMasterDis / m_NoOfSegments;
                    d = m_CamMasterDis / m_NoOfSegments / m_MasterVelocity;
                    // The slice starts where the previous one ended, at the start ratio for the
                    // first cam slice.
                    ratio2 = PrevRatio;
                    if (Cam_Type.Equals("0"))
                    {
                        // Rise: x = dis1 - tmp is the position inside the cam, and the ratio
                        // climbs 2h/L per unit. With L 200, h 1 and N 4, x 50 gives start + 0.5.
                        ratio1 = (float)(m_StartRatio + 1 * 2 * (m_CamHeight / m_CamMasterDis) * (dis1 - tmp));

                        // Past the midpoint the ratio falls back to start at x = L: x 150 gives
                        // start + 0.5, x 200 gives start.
                        if (dis1 > tmp + m_CamMasterDis / 2)
                            ratio1 = (float)(m_StartRatio + 1 * -m_CamHeight / (m_CamMasterDis / 2) * (dis1 - tmp - m_CamMasterDis));

                        // An exact midpoint takes the apex set in resolveintosegments, start + h,
                        // which is what the rise formula gives at x 100.
                        if (dis1 == tmp + m_CamMasterDis / 2)
                            ratio1 = m_EndRatio;

                    }
                    else if (Cam_Type.Equals("1"))
                    {
                        // First quarter ramps up at 4h/L. With L 200 and h 2, x 25 gives start +
                        // 1.
                        if (dis1 < tmp + m_CamMasterDis / 4)
                            ratio1 = (float)(m_StartRatio + 4 * (m_CamHeight / m_CamMasterDis) * (dis1 - tmp));

                        // Middle half follows start + h - 4h(x - L/4)/L: x 75 gives start + 1, x
                        // 125 gives start - 1.
                        if (dis1 > tmp + m_CamMasterDis / 4 && dis1 < tmp + 3 * m_CamMasterDis / 4)
                            ratio1 = (float)(m_StartRatio + 2 * (2 * m_CamHeight / m_CamMasterDis) * (tmp + m_CamMasterDis / 4 - dis1) + m_CamHeight);

                        // Last quarter climbs back: x 175 gives start + 8·(-25)/200 = start - 1.
                        if (dis1 > tmp + 3 * m_CamMasterDis / 4 && dis1 < tmp + m_CamMasterDis)
                            ratio1 = (float)(m_StartRatio + 4 * (m_CamHeight / m_CamMasterDis) * (dis1 - tmp - m_CamMasterDis));

                        // The strict comparisons above skip exact quarter and half points, so
                        // these equality cases supply the corner values.
                        if (dis1 == tmp + m_CamMasterDis / 4)
                            ratio1 = m_StartRatio + m_CamHeight;

                        if (dis1 == tmp + m_CamMasterDis / 2)
                            ratio1 = m_StartRatio;

                        if (dis1 == tmp + 3 * m_CamMasterDis / 4)
                            ratio1 = m_StartRatio - m_CamHeight;

                        // The >= also catches slice ends that rounding pushes just past L.
                        if (dis1 >= tmp + m_CamMasterDis)
                            ratio1 = m_StartRatio;
                    }
                    tmp1 = dis1 - os;
                    // Trapezoid rule: the area under a linearly changing ratio over the slice is
                    // the slave travel. Ratios 1.0 to 1.5 over 25 units give 31.25.
                    m_tmp = tmp1 * (ratio2 + ratio1) / 2;
                    os = dis1;
                    m_Velocity = d;
                    m_MasterDist = ratio2;
                    //Find Negative and Positive peak ratio 
                    if (PrevRatio < ratio1)
                    {
                        // Compared with the previous slice end, not with the peaks: a rising ratio
                        // can set a new positive peak, and a flat or falling one a new negative
                        // peak.
                        vPositivePeakRatio = (ratio1 > vPositivePeakRatio) ? ratio1 : vPositivePeakRatio;
                    }
                    else
                    {
                        vNegativePeakRatio = (ratio1 < vNegativePeakRatio) ? ratio1 : vNegativePeakRatio;
                    }
                    PrevRatio = ratio1;
                    //Find Peak Ratio if stroke is negative then opposite
                    if (m_TotSlaveDis < 0)
                    {
                        // A negative stroke's peak is the most negative ratio, matching the
                        // MAX_POSITIVE start chosen before the loop.
                        vPeakRatio = (ratio1 < vPeakRatio) ? ratio1 : vPeakRatio;
                    }
                    else
                        vPeakRatio = (ratio1 > vPeakRatio) ? ratio1 : vPeakRatio;


                }
                // Velocities are the end ratios times master velocity, and time is slice length
                // over master velocity. Continuing the example with Vm 50: 50 to 75 over 0.5, so
                // acceleration 50.
                Ve1 = ratio2 * m_MasterVelocity;
                Ve2 = ratio1 * m_MasterVelocity;
                Ve1_1 = tmp1 / m_MasterVelocity;
                VeDif = Ve2 - Ve1;
                camVe = VeDif / Ve1_1;
                // Segment numbers are 1-based; the lead-in, when present, is segment 1.
                objMotSegRef.setMotionParam("INITIAL_VELOCITY", Ve1, inc + 1);
                objMotSegRef.setMotionParam("FINAL_VELOCITY", Ve2, inc + 1);
                objMotSegRef.setMotionParam("DISPLACEMENT", m_tmp, inc + 1);
                objMotSegRef.setMotionParam("TIME", Ve1_1, inc + 1);
                objMotSegRef.setMotionParam("ACCELERATION", camVe, inc + 1);
                objMotSegRef.setUnit(1, "ACCELERATION");
                objMotSegRef.setUnit(1, "INITIAL_VELOCITY");
                objMotSegRef.setUnit(1, "FINAL_VELOCITY");
                objMotSegRef.setUnit(1, "DISPLACEMENT");
                objMotSegRef.setUnit(1, "TIME");
                // Each segment is tagged linear whichever class was chosen, consistent with its
                // constant acceleration.
                objMotSegRef.CurveType = "LINEARPROFILE";

                // adding the motion segment to the profile
                this.addSegment(objMotSegRef, inc + 1);
            }
            // Type 0: the end ratio is the peak unless the start ratio has a larger magnitude, and
            // the height becomes the measured peak minus start.
            if (Cam_Type.Equals("0"))
            {
                m_EndRatio = ((float)Math.Abs(vPeakRatio) > (float)Math.Abs(m_StartRatio)) ? vPeakRatio : m_StartRatio;
                m_CamHeight = m_tmp = vPeakRatio - m_StartRatio;
            }
            else
            {
                // Type 1: the end ratio is whichever peak is larger in magnitude, and a tie picks
                // the negative one. Height is half the peak-to-peak span: peaks 2 and -2 give end
                // -2 and height 2.
                m_EndRatio = ((float)Math.Abs(vPositivePeakRatio) > (float)Math.Abs(vNegativePeakRatio)) ? vPositivePeakRatio : vNegativePeakRatio;
                m_CamHeight = m_tmp = ((vPositivePeakRatio - vNegativePeakRatio) / 2);
            }

        }

        /// <summary>
        /// Samples start + h·sin(angle) at each slice end. Displacements use the exact integral of
        /// the sine, while velocities and acceleration still join the end ratios linearly.
        /// </summary>
        private void computeSinusoidalCam()
        {
            MotionSegment objMotSegRef = null;
            float m_SegmentsLen;
            float tmp = m_CycleMasterDis - m_CamMasterDis;
            float os = tmp, dis1, tmp1, Ve1 = 0, Ve2 = 0, d, Ve1_1, VeDif, camVe;
            float ratio1 = 0, PrevRatio = m_StartRatio, ratio2 = 0, m_Velocity = 0, m_MasterDist = 0;
            // i counts cam slices from 1 and skips the lead-in, so the angle is always 0 at the
            // cam start.
            int inc, i = 1;
            // rad and oldrad are the angles at the end and start of the current slice; oldrad
            // stays 0 through the lead-in.
            double rad = 0, oldrad = 0;
            float m_tmp;

            if (m_TotSlaveDis > 0)
                vPeakRatio = MAX_NEGATIVE;
            else
                vPeakRatio = MAX_POSITIVE;
            m_tmp = 0f;
            vPositivePeakRatio = MAX_NEGATIVE;
            vNegativePeakRatio = MAX_POSITIVE;

            m_SegmentsLen = TotalSegmentsCount;

            for (inc = 0; inc < m_SegmentsLen; inc++)
            {

                if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
                    objMotSegRef = new LinearSegment();
                else
                    objMotSegRef = new RotarySegment();

                if (m_CycleMasterDis != m_CamMasterDis && inc == 0)
                {
                    tmp1 = tmp;
                    ratio2 = m_StartRatio;
                    ratio1 = m_StartRatio;
                    m_tmp = tmp1 * ratio2;
                }
                else
                {
                    dis1 = os + m_CamMasterDis / m_NoOfSegments;
                    d = m_CamMasterDis / m_NoOfSegments / m_MasterVelocity;
                    ratio2 = PrevRatio;

                    if (Cam_Type.Equals("0"))
                    {
                        // Type 0 spreads half a sine period over N slices, so the last slice ends
                        // back at start. With N 4 and i 1 the angle is π/4, giving start + 0.707h.
                        rad = i * (float)Math.PI / m_NoOfSegments;
                        ratio1 = m_StartRatio + m_CamHeight * (float)Math.Sin(rad);
                    }
                    else if (Cam_Type.Equals("1"))
                    {
                        // Type 1 spreads a full period: start + h at the quarter, start - h at
                        // three quarters, start again at the end.
                        rad = i * 2 * (float)Math.PI / m_NoOfSegments;
                        ratio1 = m_StartRatio + m_CamHeight * (float)Math.Sin(rad);
                    }

                    // For N 4 and i 1 the displacement below works out to start·Δx + h·Δx·(4/π)(1
                    // - 0.707), about start·Δx + 0.373·h·Δx.
                    tmp1 = dis1 - os;
                    // The displacement is the exact integral of start + h*sin over [oldrad, rad],
                    // scaled from the angle variable to the master length.
                    m_tmp = m_StartRatio * tmp1 + m_CamHeight * (tmp1 / (float)(rad - oldrad)) * ((float)Math.Cos(oldrad) - (float)Math.Cos(rad));
                    os = dis1;
                    m_Velocity = d;
                    m_MasterDist = ratio2;
                    // Advanced only for cam slices, keeping angle and slice index in step.
                    i = i + 1;
                    //Find Negative and Positive peak ratio 
                    if (PrevRatio < ratio1)
                    {
                        vPositivePeakRatio = (ratio1 > vPositivePeakRatio) ? ratio1 : vPositivePeakRatio;
                    }
                    else
                    {
                        vNegativePeakRatio = (ratio1 < vNegativePeakRatio) ? ratio1 : vNegativePeakRatio;
                    }
                    PrevRatio = ratio1;
                    //Find Peak Ratio if stroke is negative then opposite
                    if (m_TotSlaveDis < 0)
                    {
                        vPeakRatio = (ratio1 < vPeakRatio) ? ratio1 : vPeakRatio;
                    }
                    else
                        vPeakRatio = (ratio1 > vPeakRatio) ? ratio1 : vPeakRatio;
                    // Becomes the lower limit of the next slice's integral.
                    oldrad = rad;
                }
                // Velocities come from the end ratios just as in the triangular cam; only the
                // displacement above differs.
                Ve1 = ratio2 * m_MasterVelocity;
                Ve2 = ratio1 * m_MasterVelocity;
                Ve1_1 = tmp1 / m_MasterVelocity;
                VeDif = Ve2 - Ve1;
                camVe = VeDif / Ve1_1;
                objMotSegRef.setMotionParam("INITIAL_VELOCITY", Ve1, inc + 1);
                objMotSegRef.setMotionParam("FINAL_VELOCITY", Ve2, inc + 1);
                objMotSegRef.setMotionParam("DISPLACEMENT", m_tmp, inc + 1);
                objMotSegRef.setMotionParam("TIME", Ve1_1, inc + 1);
                objMotSegRef.setMotionParam("ACCELERATION", camVe, inc + 1);
                objMotSegRef.setUnit(1, "ACCELERATION");
                objMotSegRef.setUnit(1, "INITIAL_VELOCITY");
                objMotSegRef.setUnit(1, "FINAL_VELOCITY");
                objMotSegRef.setUnit(1, "DISPLACEMENT");
                objMotSegRef.setUnit(1, "TIME");
                objMotSegRef.CurveType = "LINEARPROFILE";

                // adding the motion segment to the profile
                this.addSegment(objMotSegRef, inc + 1);
            }
            // The closing step is the same as in the triangular cam: the measured peaks replace
            // the end ratio and height.
            if (Cam_Type.Equals("0"))
            {
                m_EndRatio = ((float)Math.Abs(vPeakRatio) > (float)Math.Abs(m_StartRatio)) ? vPeakRatio : m_StartRatio;
                m_CamHeight = m_tmp = vPeakRatio - m_StartRatio;
            }
            else
            {
                m_EndRatio = ((float)Math.Abs(vPositivePeakRatio) > (float)Math.Abs(vNegativePeakRatio)) ? vPositivePeakRatio : vNegativePeakRatio;
                m_CamHeight = m_tmp = ((vPositivePeakRatio - vNegativePeakRatio) / 2);
            }
        }

        /// <summary>
        /// Builds the ratio from named pieces chosen by the sixteenth of the cam in which each
        /// slice end lies. Type 0 is one lobe, and type 1 compresses it into the first half with a
        /// negated mirror in the second.
        /// </summary>
        private void computeModTrapCam()
        {
            MotionSegment objMotSegRef = null;

            float m_SegmentsLen;
            float tmp = m_CycleMasterDis - m_CamMasterDis;
            float os = tmp, dis1, tmp1, Ve1 = 0, Ve2 = 0, d, Ve1_1, VeDif, camVe;
            float ratio1 = 0, PrevRatio = m_StartRatio, ratio2 = 0, m_Velocity = 0, m_MasterDist = 0;
            int inc;

            // P is the master position inside the cam, excluding the lead-in; nop is the 1-based
            // sixteenth holding P; f6 scales the shape.
            float P = 0, f6, nop;
            double PMD;
            float m_tmp;

            if (m_TotSlaveDis > 0)
                vPeakRatio = MAX_NEGATIVE;
            else
                vPeakRatio = MAX_POSITIVE;
            m_tmp = 0f;
            vPositivePeakRatio = MAX_NEGATIVE;
            vNegativePeakRatio = MAX_POSITIVE;

            m_SegmentsLen = TotalSegmentsCount;

            for (inc = 0; inc < m_SegmentsLen; inc++)
            {

                if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
                    objMotSegRef = new LinearSegment();
                else
                    objMotSegRef = new RotarySegment();

                if (m_CycleMasterDis != m_CamMasterDis && inc == 0)
                {
                    tmp1 = tmp;
                    ratio2 = m_StartRatio;
                    ratio1 = m_StartRatio;
                    m_tmp = tmp1 * ratio2;
                }
                else
                {
                    // P and dis1 advance by the same slice length, but P starts at 0 rather than
                    // at the lead-in end.
                    P = P + m_CamMasterDis / m_NoOfSegments;
                    dis1 = os + m_CamMasterDis / m_NoOfSegments;
                    d = m_CamMasterDis / m_NoOfSegments / m_MasterVelocity;
                    ratio2 = PrevRatio;

                    // With L 200 and N 8, P 25 gives floor(2) + 1 = nop 3; P 200 gives nop 17,
                    // which lands in the final branch. Because P is a running sum, a boundary can
                    // fall just below an integer and select the earlier piece.
                    nop = (float)(Math.Floor((16 * Math.Abs(P) / Math.Abs(m_CamMasterDis))) + 1);


                    // Fraction of the cam covered so far, 0 to 1, used as the argument of every
                    // piece.
                    PMD = P / m_CamMasterDis;
                    if (Cam_Type.Equals("0"))
                    {
                        /*
                        *   Funtion for SERV A
                        */

                        f6 = m_TotSlaveDis - m_StartRatio * m_CycleMasterDis;

                        // f6 is the stroke left after the start ratio's contribution over the
                        // whole cycle (S 100, start 0.2, cycle 300 gives 40), scaled by 1/L. The
                        // pieces are cosine blends for nop 1–2 and 15 onward, a rising line for
                        // 3–6, a cosine cap for 7–10 and a falling line for 11–14.
                        if (nop == 1 || nop == 2)
                            ratio1 = (float)(0.38898448 * (f6 / m_CamMasterDis) * (1 - Math.Cos(12.566370614359172 * (PMD))));

                        else if (nop == 3 || nop == 4 || nop == 5 || nop == 6)
                            ratio1 = (float)(f6 / m_CamMasterDis * (4.888124 * (PMD) - 0.22203097));

                        else if (nop == 7 || nop == 8 || nop == 9 || nop == 10)
                            ratio1 = (float)(f6 / m_CamMasterDis * (1.6110154 - 0.38898448 * Math.Cos(12.566370614359172 * (PMD) - Math.PI)));

                        else if (nop == 11 || nop == 12 || nop == 13 || nop == 14)
                            ratio1 = (float)(f6 / m_CamMasterDis * (-4.888124 * (PMD) + 4.6660917));

                        else
                            ratio1 = (float)(0.38898448 * (f6 / m_CamMasterDis) * (1 + Math.Cos(12.566370614359172 * (PMD) - 9.42477796076938)));

                    }
                    else if (Cam_Type.Equals("1"))
                    {
                        /*
                        *   Funtion for SERV B
                        */

                        f6 = (m_CamHeight + m_StartRatio) * m_CamMasterDis / 4;

                        // f6 here is (h + start)·L/4. Nop 1–8 run the type 0 pieces at double rate
                        // via 2·PMD; nop 9 onward replay them through 1 - PMD with the sign
                        // flipped, producing a negative lobe.
                        if (nop == 1)
                            ratio1 = (float)(2 * (0.38898448 * (f6 / m_CamMasterDis) * (1 - Math.Cos(12.566370614359172 * (2 * PMD)))));

                        else if (nop == 2 || nop == 3)
                            ratio1 = (float)(2 * (f6 / m_CamMasterDis * (4.888124 * (2 * PMD) - 0.22203097)));

                        else if (nop == 4 || nop == 5)
                            ratio1 = (float)(2 * (f6 / m_CamMasterDis * (1.6110154 - 0.38898448 * Math.Cos(12.566370614359172 * (2 * PMD) - Math.PI))));

                        else if (nop == 6 || nop == 7)
                            ratio1 = (float)(2 * (f6 / m_CamMasterDis * (-4.888124 * (2 * PMD) + 4.6660917)));

                        else if (nop == 8)
                            ratio1 = (float)(2 * (0.38898448 * (f6 / m_CamMasterDis) * (1 + Math.Cos(12.566370614359172 * (2 * PMD) - 9.42477796076938))));

                        else if (nop == 9)
                            ratio1 = (float)(-2 * (0.38898448 * (f6 / m_CamMasterDis) * (1 + Math.Cos(12.566370614359172 * (2 * (1 - PMD)) - 9.42477796076938))));

                        else if (nop == 10 || nop == 11)
                            ratio1 = (float)(-2 * (f6 / m_CamMasterDis * (-4.888124 * (2 * (1 - PMD)) + 4.6660917)));

                        else if (nop == 12 || nop == 13)
                            ratio1 = (float)(-2 * (f6 / m_CamMasterDis * (1.6110154 - 0.38898448 * Math.Cos(12.566370614359172 * (2 * (1 - PMD)) - Math.PI))));

                        else if (nop == 14 || nop == 15)
                            ratio1 = (float)(-2 * (f6 / m_CamMasterDis * (4.888124 * (2 * (1 - PMD)) - 0.22203097)));

                        else
                            ratio1 = (float)(-2 * (0.38898448 * (f6 / m_CamMasterDis) * (1 - Math.Cos(12.566370614359172 * (2 * (1 - PMD))))));
                    }

                    // Slice length, needed for both displacement and time.
                    tmp1 = dis1 - os;
                    // increment the cycle ratio.
                    ratio1 += m_StartRatio;
                    // The displacement uses ratio1 after the start ratio is added, matching
                    // ratio2, which already includes it from the previous slice.
                    m_tmp = tmp1 * (ratio2 + ratio1) / 2;
                    os = dis1;
                    m_Velocity = d;
                    m_MasterDist = ratio2;

                    //Find Negative and Positive peak ratio 
                    if (PrevRatio < ratio1)
                    {
                        // Same peak bookkeeping as the other shapes, applied to the ratio after
                        // the start ratio is added.
                        vPositivePeakRatio = (ratio1 > vPositivePeakRatio) ? ratio1 : vPositivePeakRatio;
                    }
                    else
                    {
                        vNegativePeakRatio = (ratio1 < vNegativePeakRatio) ? ratio1 : vNegativePeakRatio;
                    }
                    PrevRatio = ratio1;
                    //Find Peak Ratio if stroke is negative then opposite
                    if (m_TotSlaveDis < 0)
                    {
                        vPeakRatio = (ratio1 < vPeakRatio) ? ratio1 : vPeakRatio;
                    }
                    else
                        vPeakRatio = (ratio1 > vPeakRatio) ? ratio1 : vPeakRatio;

                }
                // Segment fields follow the shared rule: ratio × master velocity, slice length
                // over master velocity, and velocity change over time.
                Ve1 = ratio2 * m_MasterVelocity;
                Ve2 = ratio1 * m_MasterVelocity;
                Ve1_1 = tmp1 / m_MasterVelocity;
                VeDif = Ve2 - Ve1;
                camVe = VeDif / Ve1_1;
                objMotSegRef.setMotionParam("INITIAL_VELOCITY", Ve1, inc + 1);
                objMotSegRef.setMotionParam("FINAL_VELOCITY", Ve2, inc + 1);
                objMotSegRef.setMotionParam("DISPLACEMENT", m_tmp, inc + 1);
                objMotSegRef.setMotionParam("TIME", Ve1_1, inc + 1);
                objMotSegRef.setMotionParam("ACCELERATION", camVe, inc + 1);
                objMotSegRef.setUnit(1, "ACCELERATION");
                objMotSegRef.setUnit(1, "INITIAL_VELOCITY");
                objMotSegRef.setUnit(1, "FINAL_VELOCITY");
                objMotSegRef.setUnit(1, "DISPLACEMENT");
                objMotSegRef.setUnit(1, "TIME");
                objMotSegRef.CurveType = "LINEARPROFILE";

                // adding the motion segment to the profile
                this.addSegment(objMotSegRef, inc + 1);
            }
            // The end ratio and height are measured from the sampled ratios, so they can differ
            // from the height set in resolveintosegments.
            if (Cam_Type.Equals("0"))
            {
                m_EndRatio = ((float)Math.Abs(vPeakRatio) > (float)Math.Abs(m_StartRatio)) ? vPeakRatio : m_StartRatio;
                m_CamHeight = m_tmp = vPeakRatio - m_StartRatio;
            }
            else
            {
                m_EndRatio = ((float)Math.Abs(vPositivePeakRatio) > (float)Math.Abs(vNegativePeakRatio)) ? vPositivePeakRatio : vNegativePeakRatio;
                m_CamHeight = m_tmp = ((vPositivePeakRatio - vNegativePeakRatio) / 2);
            }
        }

        /// <summary>
        /// Same slicing and sixteenth indexing as the mod-trap cam, with a long sine section
        /// between short cosine blends.
        /// </summary>
        private void computeModSineCam()
        {
            MotionSegment objMotSegRef = null;

            float m_SegmentsLen;
            float tmp = m_CycleMasterDis - m_CamMasterDis;
            float os = tmp, dis1, tmp1, Ve1 = 0, Ve2 = 0, d, Ve1_1, VeDif, camVe;
            float ratio1 = 0, PrevRatio = m_StartRatio, ratio2 = 0, m_Velocity = 0, m_MasterDist = 0;
            int inc;

            float P = 0, f6, nop;
            double PMD;
            float m_tmp;

            if (m_TotSlaveDis > 0)
                vPeakRatio = MAX_NEGATIVE;
            else
                vPeakRatio = MAX_POSITIVE;
            m_tmp = 0f;
            vPositivePeakRatio = MAX_NEGATIVE;
            vNegativePeakRatio = MAX_POSITIVE;

            m_SegmentsLen = TotalSegmentsCount;

            for (inc = 0; inc < m_SegmentsLen; inc++)
            {

                if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
                    objMotSegRef = new LinearSegment();
                else
                    objMotSegRef = new RotarySegment();

                if (m_CycleMasterDis != m_CamMasterDis && inc == 0)
                {
                    tmp1 = tmp;
                    ratio2 = m_StartRatio;
                    ratio1 = m_StartRatio;
                    m_tmp = tmp1 * ratio2;
                }
                else
                {
                    P = P + m_CamMasterDis / m_NoOfSegments;
                    dis1 = os + m_CamMasterDis / m_NoOfSegments;
                    d = m_CamMasterDis / m_NoOfSegments / m_MasterVelocity;
                    ratio2 = PrevRatio;

                    // Gives 1 to 16 inside the cam and 17 at its end, with boundary points
                    // belonging to the later piece.
                    nop = (float)(Math.Floor((16 * Math.Abs(P) / Math.Abs(m_CamMasterDis))) + 1);


                    // Fraction of the cam covered at this slice end.
                    PMD = P / m_CamMasterDis;
                    if (Cam_Type.Equals("0"))
                    {
                        /* 
                        *   Function for SERV A
                        */

                        f6 = m_TotSlaveDis - m_StartRatio * m_CycleMasterDis;

                        // Type 0 uses cosine blends for the first eighth (nop 1–2) and from nop 15
                        // on, with a sine section for nop 3–14, all scaled by f6/L.
                        if (nop == 1 || nop == 2)
                            ratio1 = (float)(f6 * 0.43990085 * (1 - Math.Cos(12.566370614359172 * PMD)) / m_CamMasterDis);

                        else if (nop == 3 || nop == 4 || nop == 5 || nop == 6 || nop == 7 || nop == 8 || nop == 9 || nop == 10 || nop == 11 || nop == 12 || nop == 13 || nop == 14)
                            ratio1 = (float)(f6 * (0.43990085 + 1.31970252 * Math.Sin(12.566370614359172 * (PMD) / 3 - (Math.PI / 6))) / m_CamMasterDis);

                        else
                            ratio1 = (float)(f6 * 0.43990085 * (1 - Math.Cos(6.283185307179586 * (2 * PMD - 1))) / m_CamMasterDis);
                    }
                    else if (Cam_Type.Equals("1"))
                    {

                        /* 
                        *   Funtion for SERV B
                        */

                        f6 = (m_CamHeight + m_StartRatio) * m_CamMasterDis / 4;

                        // Type 1 runs nop 1, 2–7 and 8 as a compressed positive lobe, then nop 9,
                        // 10–15 and the rest as its negated mirror through 1 - PMD.
                        if (nop == 1)
                            ratio1 = (float)(2 * f6 * 0.43990085 * (1 - Math.Cos(25.132741228718345 * PMD)) / m_CamMasterDis);

                        else if (nop == 2 || nop == 3 || nop == 4 || nop == 5 || nop == 6 || nop == 7)
                            ratio1 = (float)(2 * f6 * (0.43990085 + 1.31970252 * Math.Sin(25.132741228718345 * PMD / 3 - (Math.PI / 6))) / m_CamMasterDis);

                        else if (nop == 8)
                            ratio1 = (float)(2 * f6 * 0.43990085 * (1 - Math.Cos(6.283185307179586 * (4 * PMD - 1))) / m_CamMasterDis);

                        else if (nop == 9)
                            ratio1 = (float)(-2 * f6 * 0.43990085 * (1 - Math.Cos(6.283185307179586 * (2 * (2 * (1 - PMD)) - 1))) / m_CamMasterDis);

                        else if (nop == 10 || nop == 11 || nop == 12 || nop == 13 || nop == 14 || nop == 15)
                            ratio1 = (float)(-2 * f6 * (0.43990085 + 1.31970252 * Math.Sin(25.132741228718345 * (1 - PMD) / 3 - (Math.PI / 6))) / m_CamMasterDis);

                        else
                            ratio1 = (float)(-2 * f6 * 0.43990085 * (1 - Math.Cos(25.132741228718345 * (1 - PMD))) / m_CamMasterDis);
                    }


                    tmp1 = dis1 - os;
                    // increment the cycle ratio.
                    ratio1 += m_StartRatio;
                    // Both ends now include the start ratio, so the trapezoid gives the slice's
                    // full slave travel.
                    m_tmp = tmp1 * (ratio2 + ratio1) / 2;
                    os = dis1;
                    m_Velocity = d;
                    m_MasterDist = ratio2;

                    //Find Negative and Positive peak ratio
                    if (PrevRatio < ratio1)
                    {
                        // A rising ratio can set the positive peak; a flat or falling one the
                        // negative peak.
                        vPositivePeakRatio = (ratio1 > vPositivePeakRatio) ? ratio1 : vPositivePeakRatio;
                    }
                    else
                    {
                        vNegativePeakRatio = (ratio1 < vNegativePeakRatio) ? ratio1 : vNegativePeakRatio;
                    }
                    // Carries this slice's end ratio into the next slice's start.
                    PrevRatio = ratio1;

                    //Find Peak Ratio if stroke is negative then opposite
                    if (m_TotSlaveDis < 0)
                    {
                        vPeakRatio = (ratio1 < vPeakRatio) ? ratio1 : vPeakRatio;
                    }
                    else
                        vPeakRatio = (ratio1 > vPeakRatio) ? ratio1 : vPeakRatio;

                }
                // The lead-in reaches here too with equal ratios, giving zero acceleration.
                Ve1 = ratio2 * m_MasterVelocity;
                Ve2 = ratio1 * m_MasterVelocity;
                Ve1_1 = tmp1 / m_MasterVelocity;
                VeDif = Ve2 - Ve1;
                camVe = VeDif / Ve1_1;
                objMotSegRef.setMotionParam("INITIAL_VELOCITY", Ve1, inc + 1);
                objMotSegRef.setMotionParam("FINAL_VELOCITY", Ve2, inc + 1);
                objMotSegRef.setMotionParam("DISPLACEMENT", m_tmp, inc + 1);
                objMotSegRef.setMotionParam("TIME", Ve1_1, inc + 1);
                objMotSegRef.setMotionParam("ACCELERATION", camVe, inc + 1);
                objMotSegRef.setUnit(1, "ACCELERATION");
                objMotSegRef.setUnit(1, "INITIAL_VELOCITY");
                objMotSegRef.setUnit(1, "FINAL_VELOCITY");
                objMotSegRef.setUnit(1, "DISPLACEMENT");
                objMotSegRef.setUnit(1, "TIME");
                objMotSegRef.CurveType = "LINEARPROFILE";

                // adding the motion segment to the profile
                this.addSegment(objMotSegRef, inc + 1);
            }
            // For type 1 the height becomes half the measured peak-to-peak span of the two lobes.
            if (Cam_Type.Equals("0"))
            {
                m_EndRatio = ((float)Math.Abs(vPeakRatio) > (float)Math.Abs(m_StartRatio)) ? vPeakRatio : m_StartRatio;
                m_CamHeight = m_tmp = vPeakRatio - m_StartRatio;
            }
            else
            {
                m_EndRatio = ((float)Math.Abs(vPositivePeakRatio) > (float)Math.Abs(vNegativePeakRatio)) ? vPositivePeakRatio : vNegativePeakRatio;
                m_CamHeight = m_tmp = ((vPositivePeakRatio - vNegativePeakRatio) / 2);
            }
        }

        /// <summary>
        /// Polynomial pieces, quadratic and linear, selected by sixteenth of the cam. Type 0 is one
        /// lobe; type 1 compresses it and adds a negated mirror.
        /// </summary>
        private void computeTrapCam()
        {
            MotionSegment objMotSegRef = null;

            float m_SegmentsLen;
            float tmp = m_CycleMasterDis - m_CamMasterDis;
            float os = tmp, dis1, tmp1, Ve1 = 0, Ve2 = 0, d, Ve1_1, VeDif, camVe;
            float ratio1 = 0, PrevRatio = m_StartRatio, ratio2 = 0, m_Velocity = 0, m_MasterDist = 0;
            int inc;

            float P = 0, f6, nop;
            double PMD;
            float m_tmp;

            if (m_TotSlaveDis > 0)
                vPeakRatio = MAX_NEGATIVE;
            else
                vPeakRatio = MAX_POSITIVE;
            m_tmp = 0f;
            vPositivePeakRatio = MAX_NEGATIVE;
            vNegativePeakRatio = MAX_POSITIVE;

            m_SegmentsLen = TotalSegmentsCount;

            for (inc = 0; inc < m_SegmentsLen; inc++)
            {

                if (MotionProfile.m_strProfileType.Equals("LINEARPROFILE"))
                    objMotSegRef = new LinearSegment();
                else
                    objMotSegRef = new RotarySegment();

                if (m_CycleMasterDis != m_CamMasterDis && inc == 0)
                {
                    tmp1 = tmp;
                    ratio2 = m_StartRatio;
                    ratio1 = m_StartRatio;
                    m_tmp = tmp1 * ratio2;
                }
                else
                {
                    P = P + m_CamMasterDis / m_NoOfSegments;
                    dis1 = os + m_CamMasterDis / m_NoOfSegments;
                    d = m_CamMasterDis / m_NoOfSegments / m_MasterVelocity;
                    ratio2 = PrevRatio;

                    // Sixteenth index, 1-based; the cam end gives 17 and falls into the final
                    // branch.
                    nop = (float)(Math.Floor((16 * Math.Abs(P) / Math.Abs(m_CamMasterDis))) + 1);

                    // Fraction of the cam covered, argument to the polynomials.
                    PMD = P / m_CamMasterDis;
                    if (Cam_Type.Equals("0"))
                    {
                        /*
                        *    Funtion for SERV A
                        */

                        f6 = m_TotSlaveDis - m_StartRatio * m_CycleMasterDis;

                        // Pieces meet at their joins: at PMD 0.125 the first two both give
                        // f6·0.333/L, and at 0.375 both give 1.667. The cap peaks at f6·2/L at PMD
                        // 0.5, and the tail reaches 0 at PMD 1, returning the ratio to start.
                        if (nop == 1 || nop == 2)
                            ratio1 = (float)(f6 * 21.3333333333333 * PMD * PMD / m_CamMasterDis);

                        else if (nop == 3 || nop == 4 || nop == 5 || nop == 6)
                            ratio1 = (float)(f6 * (5.33333333333333 * PMD - 0.333333333333333) / m_CamMasterDis);

                        else if (nop == 7 || nop == 8 || nop == 9 || nop == 10)
                            ratio1 = (float)(f6 * (-21.3333333333 * PMD * PMD + 21.3333333333 * PMD - 3.3333333333333) / m_CamMasterDis);

                        else if (nop == 11 || nop == 12 || nop == 13 || nop == 14)
                            ratio1 = (float)(f6 * (-5.33333333333333 * PMD + 5) / m_CamMasterDis);

                        else
                            ratio1 = (float)(f6 * (21.3333333333 * PMD * PMD - 42.6666666666 * PMD + 21.3333333333) / m_CamMasterDis);

                    }
                    else if (Cam_Type.Equals("1"))
                    {
                        /*
                        *   Function for SERV B
                        */

                        f6 = (m_CamHeight + m_StartRatio) * m_CamMasterDis / 4;

                        // Same polynomials on 2·PMD for nop 1–8, then the negated mirror on 2·(1 -
                        // PMD) from nop 9, each piece covering half the width it has in type 0.
                        if (nop == 1)
                            ratio1 = (float)(2 * f6 * 21.3333333333333 * (2 * PMD) * (2 * PMD) / m_CamMasterDis);

                        else if (nop == 2 || nop == 3)
                            ratio1 = (float)(2 * f6 * (5.33333333333333 * (2 * PMD) - 0.333333333333333) / m_CamMasterDis);

                        else if (nop == 4 || nop == 5)
                            ratio1 = (float)(2 * f6 * (-21.3333333333 * (2 * PMD) * (2 * PMD) + 21.3333333333 * (2 * PMD) - 3.3333333333333) / m_CamMasterDis);

                        else if (nop == 6 || nop == 7)
                            ratio1 = (float)(2 * f6 * (-5.33333333333333 * (2 * PMD) + 5) / m_CamMasterDis);

                        else if (nop == 8)
                            ratio1 = (float)(2 * f6 * (21.3333333333 * (2 * PMD) * (2 * PMD) - 42.6666666666 * (2 * PMD) + 21.3333333333) / m_CamMasterDis);

                        else if (nop == 9)
                            ratio1 = (float)(-2 * f6 * (21.3333333333 * (2 * (1 - PMD)) * (2 * (1 - PMD)) - 42.6666666666 * (2 * (1 - PMD)) + 21.3333333333) / m_CamMasterDis);

                        else if (nop == 10 || nop == 11)
                            ratio1 = (float)(-2 * f6 * (-5.33333333333333 * (2 * (1 - PMD)) + 5) / m_CamMasterDis);

                        else if (nop == 12 || nop == 13)
                            ratio1 = (float)(-2 * f6 * (-21.3333333333 * (2 * (1 - PMD)) * (2 * (1 - PMD)) + 21.3333333333 * (2 * (1 - PMD)) - 3.3333333333333) / m_CamMasterDis);

                        else if (nop == 14 || nop == 15)
                            ratio1 = (float)(-2 * f6 * (5.33333333333333 * (2 * (1 - PMD)) - 0.333333333333333) / m_CamMasterDis);

                        else
                            ratio1 = (float)(-2 * f6 * 21.3333333333333 * (2 * (1 - PMD)) * (2 * (1 - PMD)) / m_CamMasterDis);
                    }

                    // Slice length, shared by the displacement and the segment time.
                    tmp1 = dis1 - os;
                    // increment the cycle ratio.
                    ratio1 += m_StartRatio;
                    // Trapezoid over the slice, with both end ratios including the start ratio.
                    m_tmp = tmp1 * (ratio2 + ratio1) / 2;
                    os = dis1;
                    m_Velocity = d;
                    m_MasterDist = ratio2;

                    //Find Negative and Positive peak ratio 
                    if (PrevRatio < ratio1)
                    {
                        vPositivePeakRatio = (ratio1 > vPositivePeakRatio) ? ratio1 : vPositivePeakRatio;
                    }
                    else
                    {
                        vNegativePeakRatio = (ratio1 < vNegativePeakRatio) ? ratio1 : vNegativePeakRatio;
                    }
                    PrevRatio = ratio1;
                    //Find Peak Ratio if stroke is negative then opposite
                    if (m_TotSlaveDis < 0)
                    {
                        vPeakRatio = (ratio1 < vPeakRatio) ? ratio1 : vPeakRatio;
                    }
                    else
                        vPeakRatio = (ratio1 > vPeakRatio) ? ratio1 : vPeakRatio;

                }
                // Segment fields use the same ratio-to-velocity rule as the other shapes.
                Ve1 = ratio2 * m_MasterVelocity;
                Ve2 = ratio1 * m_MasterVelocity;
                Ve1_1 = tmp1 / m_MasterVelocity;
                VeDif = Ve2 - Ve1;
                camVe = VeDif / Ve1_1;
                objMotSegRef.setMotionParam("INITIAL_VELOCITY", Ve1, inc + 1);
                objMotSegRef.setMotionParam("FINAL_VELOCITY", Ve2, inc + 1);
                objMotSegRef.setMotionParam("DISPLACEMENT", m_tmp, inc + 1);
                objMotSegRef.setMotionParam("TIME", Ve1_1, inc + 1);
                objMotSegRef.setMotionParam("ACCELERATION", camVe, inc + 1);
                objMotSegRef.setUnit(1, "ACCELERATION");
                objMotSegRef.setUnit(1, "INITIAL_VELOCITY");
                objMotSegRef.setUnit(1, "FINAL_VELOCITY");
                objMotSegRef.setUnit(1, "DISPLACEMENT");
                objMotSegRef.setUnit(1, "TIME");
                objMotSegRef.CurveType = "LINEARPROFILE";

                // adding the motion segment to the profile
                this.addSegment(objMotSegRef, inc + 1);
            }
            // The measured peaks replace the end ratio and height, as in the other shapes.
            if (Cam_Type.Equals("0"))
            {
                m_EndRatio = ((float)Math.Abs(vPeakRatio) > (float)Math.Abs(m_StartRatio)) ? vPeakRatio : m_StartRatio;
                m_CamHeight = m_tmp = vPeakRatio - m_StartRatio;
            }
            else
            {
                m_EndRatio = ((float)Math.Abs(vPositivePeakRatio) > (float)Math.Abs(vNegativePeakRatio)) ? vPositivePeakRatio : vNegativePeakRatio;
                m_CamHeight = m_tmp = ((vPositivePeakRatio - vNegativePeakRatio) / 2);
            }
        }

        /// <summary>
        /// Maps a quantity name to a fixed index in the shared unit table and returns that entry's
        /// SI_Default: ACCELERATION 5, DISPLACEMENT 1, VELOCITY 3, TIME 7. Matching is
        /// case-sensitive, any other name uses index 0, and a null name throws on Equals.
        /// </summary>
        private int getSIDefault(String str)
        {// Get the default SI unit

            int i = 0;
            Unit entity;

            if (str.Equals("ACCELERATION"))
            {
                i = 5;
            }
            else if (str.Equals("DISPLACEMENT"))
            {
                i = 1;
            }
            else if (str.Equals("VELOCITY"))
            {
                i = 3;
            }
            else if (str.Equals("TIME"))
            {
                i = 7;
            }

            entity = m_objEntity.getItem(i);

            return entity.SI_Default;
        }




    }
}
