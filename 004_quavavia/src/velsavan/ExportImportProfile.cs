/*
 * Exports a motion profile, read from a sizing string, to a comma-separated text file with one row
 * per equal time slice. doExport loads preferences and group profile 1 through SizingStringFactory
 * and writes a header whose columns depend on the profile domain type. It then steps through the
 * slices while walking the profile's defined segments in order, integrating v·t + ½·a·t² across
 * segment boundaries to get the slave displacement of each slice. Each row holds the slice number,
 * that displacement in the default length or angle unit, and either the master distance covered in
 * the slice or the slice duration.
 */
#region Using directives
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using quavavia.accessories;
using sellaro.units;
using System.IO;
using sellaro.sizing;
using sellaro.motionprofile;
using quavavia.motionProfile;
using System.Text;
using sellaro.mechanicalcomponent;
#endregion

namespace quavavia.velsavan
{
    /// <summary>
    /// Registered with a ProgId and made COM-visible, so COM clients can create the class and call
    /// doExport.
    /// </summary>
    [ProgId("Sizing_Engine.ExportImportProfile"),
    ComVisible(true)]
    public class ExportImportProfile
    {
        private string m_strApplicationType = null;
        protected quavavia.motionProfile.AdvancedMotionProfile m_objAMP = null;
        protected MSPreferences m_objPreferences = null;	// Preferences Object Instance
        protected MotionProfile m_objProfile = null;

        UnitConverter objUnitConverter = new UnitConverter();

        /// <summary>
        /// strTotalSubSegments must parse as an integer. A value of 0 makes the decimal division of
        /// the profile time throw DivideByZeroException.
        /// </summary>
        public virtual void doExport(string strSizingString, string strFileName, string strTotalSubSegments)
        {
            SizingStringFactory objSizingStringFactory = null;

            m_objAMP = null;

            StreamWriter objFileStreamWriter = null;

            UnitEntity objUnitEntity = new UnitEntity();
            int intTotalSubSegments = int.Parse(strTotalSubSegments);

            // Passing false overwrites any existing file at strFileName instead of appending to
            // it.
            objFileStreamWriter = new System.IO.StreamWriter(strFileName, false, Encoding.Default);

            objSizingStringFactory = new SizingStringFactory(strSizingString, "");
            m_objPreferences = new MSPreferences();
            m_objPreferences = (MSPreferences)objSizingStringFactory.loadPreferences(1);

            m_objAMP = objSizingStringFactory.loadGroupProfile(1);
            m_objProfile = (MotionProfile)m_objAMP;
            // APPLICATION_TYPE chooses between length ("LINEAR") and angle units for the distance
            // columns and the displacement conversion.
            m_strApplicationType = m_objPreferences.getParameter("APPLICATION_TYPE").StringValue;

            int definedSegments = m_objAMP.Count;
            decimal segmentVelocity = 0, segmentTime = 0;
            decimal accumulatedTime = 0;
            int definedSegmentIndex = 0;
            int subSegmentIndex = 0;

            MotionSegment segment;

            decimal profileTime = new decimal(m_objAMP.TotalTime);
            // Example: a total time of 2 s split into 4 slices gives 0.5 s per slice.
            decimal subSegmentTime = Decimal.Divide(profileTime, new decimal(intTotalSubSegments));

            //
            // Time unit
            //
            objUnitEntity.loadData((int)enumUnitType.TIME);
            string timeUnit = objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID((int)enumUnitType.TIME), (int)enumUnitType.TIME).UnitName;

            decimal initialVelocity=0, finalVelocity=0, acceleration=0;

            string distanceUnit = "";
            if (m_strApplicationType.Equals("LINEAR"))
            {
                //
                // Distance unit
                //
                objUnitEntity.loadData((int)enumUnitType.LENGTH);
                distanceUnit = objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID((int)enumUnitType.LENGTH), (int)enumUnitType.LENGTH).UnitName;
            }
            else
            {
                //
                // Angle unit
                //
                objUnitEntity.loadData((int)enumUnitType.ANGLE);
                distanceUnit = objUnitEntity.getUnitItem(UnitSelection.getDefaultUnitID((int)enumUnitType.ANGLE), (int)enumUnitType.ANGLE).UnitName;
            }

            // The comparison ignores case. Any other domain type gets a header made of just the
            // line break.
            if (m_objAMP.ProfileDomainType.ToUpper().Equals("CAMPROFILE".ToUpper()))
            {
                objFileStreamWriter.Write("Segment No.,Slave Distance(" + distanceUnit + "),Master Distance(" + distanceUnit + ")");
            }
            else if (m_objAMP.ProfileDomainType.ToUpper().Equals("VELOCITYPROFILE".ToUpper()))
            {
                objFileStreamWriter.Write("Segment No.,Slave Distance(" + distanceUnit + "),Time(" + timeUnit + ")");
            }

            objFileStreamWriter.Write("\n");

            // Segments are fetched 1-based, so definedSegmentIndex always counts how many segments
            // have been loaded so far.
            segment = m_objAMP.getSegment(definedSegmentIndex + 1);
            segmentTime = new decimal(segment.getSIValue("TIME"));
            initialVelocity = new decimal(segment.getSIValue("INITIAL_VELOCITY"));
            finalVelocity = new decimal(segment.getSIValue("FINAL_VELOCITY"));

            // Despite its name, accumulatedTime holds a velocity: the velocity at the current
            // point of the walk, starting at the first segment's initial velocity.
            accumulatedTime = initialVelocity;

            acceleration = new decimal(segment.getSIValue("ACCELERATION"));
            definedSegmentIndex++;

            for (subSegmentIndex = 0; subSegmentIndex < intTotalSubSegments; subSegmentIndex++)
            {
                // Master velocity times slice duration is the master distance covered in one
                // slice; it is written in the cam-profile column.
                segmentVelocity = Decimal.Multiply(new decimal(m_objAMP.MasterVel_SI), subSegmentTime);

                // counter is the time still to cover in this slice, and segmentTime is the time
                // left in the current segment.
                decimal counter = subSegmentTime;
                // Time spent in the last segment reached during this slice. It advances the
                // velocity once the row has been written.
                decimal remainingTime = subSegmentTime;

                // Starts at zero for each slice, so each row holds the displacement within that
                // slice only, not a running total.
                decimal displacement = Decimal.Parse("0.0", System.Globalization.NumberStyles.Any);
                while (counter.CompareTo(Decimal.Parse("0.0", System.Globalization.NumberStyles.Any)) > 0)
                {
                    // Rounding both values to 4 decimals lets a segment that ends within rounding
                    // noise of the slice end be handled as ending with it, in the else branch,
                    // instead of crossing into a new segment.
                    if (decimal.Round(segmentTime, 4).CompareTo(decimal.Round(counter, 4)) < 0)
                    {

                        // On the last defined segment there is no next segment to load, so the
                        // walk stops.
                        if (definedSegmentIndex == definedSegments)
                        {
                            break;
                        }

                        // Adds the rest of the current segment, v·t + ½·a·t², before moving on.
                        displacement = Decimal.Add(displacement, Decimal.Add(Decimal.Multiply(accumulatedTime, segmentTime), Decimal.Multiply(Decimal.Multiply(Decimal.Multiply(Decimal.Parse("0.5", System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture), acceleration), segmentTime), segmentTime)));
                        counter = Decimal.Subtract(counter, segmentTime);
                        remainingTime = counter;

                        segment = m_objAMP.getSegment(definedSegmentIndex + 1);
                        segmentTime = new decimal(segment.getSIValue("TIME"));
                        initialVelocity = new decimal(segment.getSIValue("INITIAL_VELOCITY"));
                        finalVelocity = new decimal(segment.getSIValue("FINAL_VELOCITY"));
                        acceleration = new decimal(segment.getSIValue("ACCELERATION"));
                        definedSegmentIndex++;
                        // The velocity restarts from the new segment's own initial velocity.
                        accumulatedTime = initialVelocity;
                    }
                    else
                    {
                        // Example: v = 0, a = 1 and a 0.5 s slice give 0.125; the next slice
                        // starts at v = 0.5 and gives 0.375.
                        displacement = Decimal.Add(displacement, Decimal.Add(Decimal.Multiply(accumulatedTime, counter), Decimal.Multiply(Decimal.Multiply(Decimal.Multiply(Decimal.Parse("0.5", System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture), acceleration), counter), counter)));
                        // The part of the segment not yet covered carries over into the next
                        // slice.
                        segmentTime = Decimal.Subtract(segmentTime, counter);
                        counter = Decimal.Parse("0.0", System.Globalization.NumberStyles.Any);
                        if (definedSegmentIndex == definedSegments)
                        {
                            break;
                        }
                    }
                }

                // Rows are numbered from 1.
                objFileStreamWriter.Write(System.Convert.ToString(subSegmentIndex+1));
                objFileStreamWriter.Write(",");

                if (m_strApplicationType.Equals("LINEAR"))
                {
                    decimal dispValue = new decimal(objUnitConverter.ConvertFromSI((float)decimal.ToDouble(displacement), (int)enumUnitType.LENGTH, UnitSelection.getDefaultUnitID((int)enumUnitType.LENGTH)));
                    dispValue = decimal.Round(dispValue, 6);
                    // The row's displacement is written as 0 when its sign is opposite to the
                    // current segment's initial or final velocity, or when both of those
                    // velocities are zero.
                    if (decimal.ToSingle(initialVelocity) * decimal.ToSingle(dispValue) < 0
                        || decimal.ToSingle(finalVelocity) * decimal.ToSingle(dispValue) < 0
                        || (decimal.ToSingle(initialVelocity) == decimal.ToSingle(finalVelocity) && decimal.ToSingle(initialVelocity) == 0))
                        objFileStreamWriter.Write("0");
                    else
                        objFileStreamWriter.Write(dispValue.ToString(System.Globalization.CultureInfo.InvariantCulture));

                    objFileStreamWriter.Write(",");
                }
                else if (m_strApplicationType.Equals("ROTARY"))
                {
                    decimal dispValue = new decimal(objUnitConverter.ConvertFromSI((float)decimal.ToDouble(displacement), (int)enumUnitType.ANGLE, UnitSelection.getDefaultUnitID((int)enumUnitType.ANGLE)));
                    dispValue = decimal.Round(dispValue, 6);
                    if (decimal.ToSingle(initialVelocity) * decimal.ToSingle(dispValue) < 0
                        || decimal.ToSingle(finalVelocity) * decimal.ToSingle(dispValue) < 0
                        || (decimal.ToSingle(initialVelocity) == decimal.ToSingle(finalVelocity) && decimal.ToSingle(initialVelocity) == 0))
                        objFileStreamWriter.Write("0");
                    else
                        objFileStreamWriter.Write(dispValue.ToString(System.Globalization.CultureInfo.InvariantCulture));
                    objFileStreamWriter.Write(",");
                }

                if (m_objAMP.ProfileDomainType.ToUpper().Equals("CAMPROFILE".ToUpper()))
                {
                    double segVelDouble = decimal.ToDouble(segmentVelocity);
                    int masterUnitType = m_strApplicationType.Equals("LINEAR") ? (int)enumUnitType.LENGTH : (int)enumUnitType.ANGLE;
                    segVelDouble = objUnitConverter.ConvertFromSI((float)segVelDouble, masterUnitType, UnitSelection.getDefaultUnitID(masterUnitType));
                    // Converted with the same unit type that labels the header's distance columns.
                    objFileStreamWriter.Write((System.Convert.ToString((float)segVelDouble, System.Globalization.CultureInfo.InvariantCulture)));
                }
                else if (m_objAMP.ProfileDomainType.ToUpper().Equals("VELOCITYPROFILE".ToUpper()))
                {
                    // In a velocity profile the second column is the slice duration, converted to
                    // the default time unit.
                    double segVelDouble = decimal.ToDouble(subSegmentTime);
                    segVelDouble = objUnitConverter.ConvertFromSI((float)segVelDouble, (int)enumUnitType.TIME, UnitSelection.getDefaultUnitID((int)enumUnitType.TIME));
                    objFileStreamWriter.Write((System.Convert.ToString((float)segVelDouble, System.Globalization.CultureInfo.InvariantCulture)));
                }

                objFileStreamWriter.Write("\n");

                // Advances the velocity by a·t over the time spent in the current segment, ready
                // for the next slice.
                accumulatedTime = Decimal.Add(accumulatedTime, Decimal.Multiply(acceleration , remainingTime));
            }

            // The file is written only through this writer, and it is closed once all rows are
            // done.
            objFileStreamWriter.Close();
        }
    }
}
