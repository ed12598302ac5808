/*
 * Checks the motion-profile layer against hand-worked figures: an indexing move split into
 * accelerate, run, decelerate and dwell segments, a segment that derives its missing values once
 * three are entered, a validator veto that surfaces as a DataException, and the rule that a
 * profile must end at rest. The Seg helper from the mechanical component tests supplies fully
 * entered linear segments, and getSegment counts from 1.
 */
using System;
using sellaro.exception;
using sellaro.motionprofile;
using Xunit;

namespace Sizing.Tests
{
	/// <summary>
	/// Vetoes every calculation because beforeCalculateSegment returns false; the fixed LastMessage
	/// is the text the thrown exception is later checked for.
	/// </summary>
	class RejectingValidator : MotionSegmentValidator
	{
		public string LastStatus { get { return "ABORT"; } }
		public string LastMessage { get { return "Acceleration exceeds the axis limit."; } }
		public bool beforeCalculateSegment(MotionSegment motionsegment) { return false; }
		public bool afterCalculateSegment(MotionSegment motionsegment) { return true; }
	}

	public class MotionProfileTests
	{
		static void Near(double expected, double actual)
		{
			// The tolerance is relative 1e-4 plus absolute 1e-6: for 0.45 the band is 0.45 ±
			// 0.000046, and near zero the 1e-6 term keeps the check from demanding exact equality.
			Assert.InRange(actual, expected - Math.Abs(expected) * 1e-4 - 1e-6, expected + Math.Abs(expected) * 1e-4 + 1e-6);
		}

		static IndexingProfile Indexing(float velocityFactor)
		{
			IndexingProfile p = new IndexingProfile();
			p.ProfileType = MotionProfile.LINEARPROFILE;
			p.CurveType = IndexingProfile.CURVE_LINEAR;
			p.setMotionParam(IndexingProfile.MOVE_DISPLACEMENT, 300);
			p.setUnit(2, IndexingProfile.MOVE_DISPLACEMENT); // mm
			p.setMotionParam(IndexingProfile.MOVE_TIME, 1);
			p.setMotionParam(IndexingProfile.DWELL_TIME, 0.5f);
			p.setMotionParam(IndexingProfile.VELOCITY_FACTOR, velocityFactor);
			p.setMotionParam(IndexingProfile.SKEW_FACTOR, 0.5f);
			// Called last, once every move parameter and the displacement unit are in place; the
			// test then reads the segments this call produced.
			p.ComputeProfile();
			return p;
		}

		[Fact]
		public void IndexingMove_ResolvesIntoAccelerateRunDecelerateDwell()
		{
			// 300 mm in 1 s, velocity factor 1.5, skew 0.5:
			// v = 0.3·1.5 = 0.45 m/s; run time = 1·(2/1.5 - 1) = 1/3 s; ramps 2·1·(1 - 1/1.5)·0.5 = 1/3 s;
			// a = 0.45·3 = 1.35 m/s²; ramp distance 0.075 m, run distance 0.15 m.
			IndexingProfile p = Indexing(1.5f);
			Assert.True(p.Valid);
			Assert.Equal(4, p.Count);
			MotionSegment acc = p.getSegment(1), run = p.getSegment(2), dec = p.getSegment(3), dwell = p.getSegment(4);
			Near(0, acc.getSIValue(MotionSegment.INITIAL_VELOCITY));
			Near(0.45, acc.getSIValue(MotionSegment.FINAL_VELOCITY));
			Near(1.35, acc.getSIValue(MotionSegment.ACCELERATION));
			Near(1 / 3.0, acc.getSIValue(MotionSegment.TIME));
			Near(0.075, acc.getSIValue(MotionSegment.DISPLACEMENT));
			Near(0.45, run.getSIValue(MotionSegment.INITIAL_VELOCITY));
			Near(0.15, run.getSIValue(MotionSegment.DISPLACEMENT));
			Near(0.45, dec.getSIValue(MotionSegment.INITIAL_VELOCITY));
			Near(0, dec.getSIValue(MotionSegment.FINAL_VELOCITY));
			Near(1 / 3.0, dec.getSIValue(MotionSegment.TIME));
			Near(0.5, dwell.getSIValue(MotionSegment.TIME));
			Near(0, dwell.getSIValue(MotionSegment.FINAL_VELOCITY));
			// The segments cover the whole move.
			double total = 0;
			// Sums 0.075 + 0.15 + 0.075 + 0 m; the dwell adds no distance, so the three moving
			// segments alone make up the 0.3 m move.
			for (int i = 1; i <= p.Count; i++)
				total += p.getSegment(i).getSIValue(MotionSegment.DISPLACEMENT);
			Near(0.3, total);
			Assert.Equal(IndexingProfile.CURVE_LINEAR, acc.CurveType);
		}

		[Fact]
		public void Segment_DerivesTheMissingValuesInItsOwnUnits()
		{
			// v0 = 0, v1 = 12 in/s, t = 0.5 s: a = 0.3048/0.5 = 0.6096 m/s² = 24 in/s²,
			// s = (0 + 0.3048)·0.5/2 = 0.0762 m = 76.2 mm.
			LinearSegment s = new LinearSegment();
			s.AutoCalculate = true;
			// Units are set before the values, so 12 is taken as in/s and getValue later reports
			// in these units, while getSIValue reports metres and seconds.
			s.setUnit(4, MotionSegment.FINAL_VELOCITY);   // in/s
			s.setUnit(4, MotionSegment.ACCELERATION);     // in/s^2
			s.setUnit(2, MotionSegment.DISPLACEMENT);     // mm
			s.setMotionParam(MotionSegment.INITIAL_VELOCITY, 0, 1);
			s.setMotionParam(MotionSegment.FINAL_VELOCITY, 12, 1);
			s.setMotionParam(MotionSegment.TIME, 0.5f, 1);
			Near(24, s.getValue(MotionSegment.ACCELERATION));
			Near(76.2, s.getValue(MotionSegment.DISPLACEMENT));

			// v0 = 1, v1 = 3 m/s over 4 m: t = 2·4/(1 + 3) = 2 s, a = (3 - 1)/2 = 1 m/s².
			LinearSegment d = new LinearSegment();
			// With AutoCalculate on, the third entered value completes the segment; here
			// displacement takes the place of time.
			d.AutoCalculate = true;
			d.setMotionParam(MotionSegment.INITIAL_VELOCITY, 1, 1);
			d.setMotionParam(MotionSegment.FINAL_VELOCITY, 3, 1);
			d.setMotionParam(MotionSegment.DISPLACEMENT, 4, 1);
			Near(2, d.getSIValue(MotionSegment.TIME));
			Near(1, d.getSIValue(MotionSegment.ACCELERATION));
		}

		[Fact]
		public void Segment_RejectedByItsValidator_ThrowsWithTheSegmentNumberAndLeavesItsValues()
		{
			LinearSegment s = new LinearSegment();
			s.AutoCalculate = true;
			s.SegmentValidator = new RejectingValidator();
			// The last argument is the segment number that appears in the error text as Segment
			// No: 2.
			s.setMotionParam(MotionSegment.INITIAL_VELOCITY, 0, 2);
			s.setMotionParam(MotionSegment.FINAL_VELOCITY, 3, 2);
			DataException e = Assert.Throws<DataException>(() => s.setMotionParam(MotionSegment.TIME, 0.01f, 2));
			Assert.Contains("Segment No: 2", e.Message);
			Assert.Contains("Acceleration exceeds the axis limit.", e.Message);
			// The rejected calculation leaves acceleration at 0 rather than the 300 that going
			// from 0 to 3 over 0.01 would give.
			Assert.Equal(0, s.getValue(MotionSegment.ACCELERATION));
		}

		[Fact]
		public void Profile_IsInvalidUntilItEndsAtRest()
		{
			MotionProfile p = new MotionProfile();
			Assert.False(p.Valid); // no segments
			p.addSegment(MechanicalComponentTests.Seg<LinearSegment>(0, 0.2f, 0.1f, 0.01f, 2), 1);
			Assert.False(p.Valid); // still moving at the end
			p.addSegment(MechanicalComponentTests.Seg<LinearSegment>(0.2f, 0, 0.1f, 0.01f, -2), 2);
			Assert.True(p.Valid);
			// Adding at position 4 while the profile holds only two segments throws DataException.
			Assert.Throws<DataException>(() => p.addSegment(new LinearSegment(), 4));
		}
	}
}
