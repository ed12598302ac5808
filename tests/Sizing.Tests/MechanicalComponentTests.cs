using System;
using sellaro.exception;
using sellaro.mechanicalcomponent;
using sellaro.motionprofile;
using sellaro.sizing;
using Xunit;

// The unit data and the profile type are static in sellaro, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Sizing.Tests
{
	// 002 leaves the peak and RMS thrust torques of its lead screw, belt pulley and gearbox
	// unimplemented (they throw); the program's subclasses supply them. These supply zero and
	// change nothing else.
	class LeadScrewUnderTest : LeadScrew
	{
		protected override float computePeak_Thrust_Torque(int index) { return 0; }
		protected override float computeRMS_Thrust_Torque(int index) { return 0; }
	}

	class BeltPulleyUnderTest : BeltPulley
	{
		protected override float computePeak_Thrust_Torque(int index) { return 0; }
		protected override float computeRMS_Thrust_Torque(int index) { return 0; }
	}

	class UserDefinedGearBoxUnderTest : UserDefinedGearBox
	{
		protected override float computePeak_Thrust_Torque(int index) { return 0; }
		protected override float computeRMS_Thrust_Torque(int index) { return 0; }
	}

	public class MechanicalComponentTests
	{
		static void Near(double expected, double actual)
		{
			Assert.InRange(actual, expected - Math.Abs(expected) * 1e-4 - 1e-7, expected + Math.Abs(expected) * 1e-4 + 1e-7);
		}

		internal static T Seg<T>(float v0, float v1, float t, float s, float a) where T : MotionSegment, new()
		{
			// All five values entered, as the profile pages and cams do.
			T seg = new T();
			seg.CurveType = MotionSegment.CURVE_LINEAR;
			seg.setMotionParam(MotionSegment.INITIAL_VELOCITY, v0, 1);
			seg.setMotionParam(MotionSegment.FINAL_VELOCITY, v1, 1);
			seg.setMotionParam(MotionSegment.TIME, t, 1);
			seg.setMotionParam(MotionSegment.DISPLACEMENT, s, 1);
			seg.setMotionParam(MotionSegment.ACCELERATION, a, 1);
			return seg;
		}

		static MotionProfile Profile(params MotionSegment[] segs)
		{
			MotionProfile p = new MotionProfile();
			for (int i = 0; i < segs.Length; i++)
				p.addSegment(segs[i], i + 1);
			return p;
		}

		// A 10 kg load with 20 N thrust: accelerate 0→0.2 m/s at 2 m/s², run, stop at -8 m/s².
		static LinearLoad LinearLoadReflected()
		{
			LinearLoad load = new LinearLoad();
			LinearLoadParameter lp = new LinearLoadParameter();
			lp.setLoad(10, 1);   // kg
			lp.setThrust(20, 1); // N
			load.LoadParameters = lp;
			load.MotionProfile = Profile(
				Seg<LinearSegment>(0, 0.2f, 0.1f, 0.01f, 2),
				Seg<LinearSegment>(0.2f, 0.2f, 0.5f, 0.1f, 0),
				Seg<LinearSegment>(0.2f, 0, 0.025f, 0.0025f, -8));
			load.computeReflections();
			return load;
		}

		// Pitch 10 mm/rev, 90 %, 2 kg carriage, screw 10 kg·mm², coupling 5 kg·mm², μ 0.1, 30°.
		static LeadScrewUnderTest LeadScrewOnLoad()
		{
			LeadScrewUnderTest ls = new LeadScrewUnderTest();
			ls.setValue(LeadScrew.PITCH, 10, 2);            // mm/rev
			ls.setValue(LeadScrew.EFFICIENCY, 90, 1);
			ls.setValue(LeadScrew.CAR_MASS, 2, 1);          // kg
			ls.setValue(LeadScrew.INERTIA, 10, 1);          // kg-mm^2
			ls.setValue(LeadScrew.COUPLING_INERTIA, 5, 1);  // kg-mm^2
			ls.setValue(LeadScrew.COF_FRICTION, 0.1f, 1);
			ls.setValue(LeadScrew.ORIENTATION, 30, 2);      // deg
			ls.InputReflections = LinearLoadReflected().OutputReflections;
			Assert.True(ls.Valid);
			ls.computeReflections();
			return ls;
		}

		// Lead screw figures: p = 0.01 m, 2π/p = 628.3185 rad/m, moving mass m = 12 kg,
		// g = 9.81, Js + Jc = 1.5e-5 kg·m². Load-side force in a segment:
		// F = m·a + thrust + m·g·sin30 + μ·m·g·cos30 = m·a + 20 + 58.86 + 10.19479 N.
		// Motor torque = F·p/2π ÷ η when the motor drives, × η when the load drives back,
		// plus (Js + Jc)·α, which the code keeps outside the efficiency.
		static double Force(double a) { return 12 * a + 20 + 12 * 9.81 * 0.5 + 12 * 9.81 * Math.Cos(Math.PI / 6) * 0.1; }
		const double Lead = 0.01 / (2 * Math.PI);

		[Fact]
		public void LinearLoad_ReflectsEachSegmentWithItsMassThrustAndAverageVelocity()
		{
			Segment s = LinearLoadReflected().OutputReflections.items(0);
			Near(0.2, s.getSIValue(SegmentLinearReflections.FINAL_VELOCITY));
			Near(2, s.getSIValue(SegmentLinearReflections.ACCELERATION));
			Near(0.1, s.getSIValue(SegmentLinearReflections.TIME));
			Near(10, s.getSIValue(SegmentLinearReflections.TOTAL_MASS));
			Near(20, s.getSIValue(SegmentLinearReflections.TOTAL_THRUST));
			// (0 + 0.2) / 2
			Near(0.1, s.getSIValue(SegmentLinearReflections.AVERAGE_VELOCITY));
		}

		[Fact]
		public void LeadScrew_ReflectsTheProfileToTheMotorShaft_MotorDriving()
		{
			LeadScrewUnderTest ls = LeadScrewOnLoad();
			Segment m = ls.OutputReflections.items(0);
			// ω = 2π·0.2/0.01 = 125.66 rad/s, α = 2π·2/0.01 = 1256.6 rad/s²
			Near(125.6637, m.getSIValue(SegmentRotaryReflections.FINAL_VELOCITY));
			Near(1256.637, m.getSIValue(SegmentRotaryReflections.ACCELERATION));
			// J = 12·(0.01/2π)² + 1e-5 + 5e-6 = 3.0396e-5 + 1.5e-5 = 4.5396e-5 kg·m²
			Near(12 * Lead * Lead + 1.5e-5, m.getSIValue(SegmentRotaryReflections.TOTAL_INERTIA));
			// gravity 58.86 N·p/2π ÷ 0.9 = 0.104088 N·m; friction 10.19479·p/2π ÷ 0.9 = 0.018028 N·m
			Near(58.86 * Lead / 0.9, m.getSIValue(SegmentRotaryReflections.GRAVITATIONAL_TORQUE));
			Near(10.19479 * Lead / 0.9, m.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE));
			// run = (20 + 58.86 + 10.19479)·p/2π ÷ 0.9 = 0.157484 N·m
			Near(89.05479 * Lead / 0.9, m.getSIValue(SegmentRotaryReflections.RUN_TORQUE));
			// total = 113.0548·p/2π ÷ 0.9 + 1.5e-5·1256.6 = 0.199924 + 0.018850 = 0.218774 N·m
			Near(Force(2) * Lead / 0.9 + 1.5e-5 * 1256.637, m.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));
			Near(Force(2) * Lead / 0.9 + 1.5e-5 * 1256.637, m.getSIValue(SegmentRotaryReflections.RMS_TOTAL_TORQUE));
			// The accelerating segment needs the most torque of the three.
			Near(Force(2) * Lead / 0.9 + 1.5e-5 * 1256.637, ls.OutputReflections.MaxRMSTorque);
		}

		[Fact]
		public void LeadScrew_StopSteeperThanTheLoadHolds_IsBackDrivenAndTakesEfficiencyAsAFactor()
		{
			Segment m = LeadScrewOnLoad().OutputReflections.items(2);
			// F = -96 + 89.05479 = -6.945 N against a positive speed: the load drives the screw,
			// so the torque is F·p/2π × 0.9 + (Js + Jc)·α, α = -8·628.3185 = -5026.5 rad/s²:
			// -0.009948 - 0.075398 = -0.085347 N·m
			Near(-5026.548, m.getSIValue(SegmentRotaryReflections.ACCELERATION));
			Near(20 * Lead * 0.9, m.getSIValue(SegmentRotaryReflections.THRUST_TORQUE));
			Near(Force(-8) * Lead * 0.9 - 1.5e-5 * 5026.548, m.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));
		}

		[Fact]
		public void BeltPulley_ReflectsARotaryLoadThroughItsRatio()
		{
			// The rotary load as the load page makes it: 0.01 kg·m², 0.5 N·m losses;
			// 0→100 rad/s in 0.1 s (1000 rad/s², 5 rad).
			UserDefinedRotaryLoad load = new UserDefinedRotaryLoad();
			load.setParameter(RotaryLoad.INERTIA, new Parameter(RotaryLoad.INERTIA, Parameter.FLOAT, "", 0.01f, 8, Parameter.UNIT_INERTIA, true));
			load.setParameter(RotaryLoad.LOSSES, new Parameter(RotaryLoad.LOSSES, Parameter.FLOAT, "", 0.5f, 3, Parameter.UNIT_TORQUE, true));
			load.MotionProfile = Profile(Seg<RotarySegment>(0, 100, 0.1f, 5, 1000));
			load.computeReflections();

			// Driver 50 mm, driven 100 mm (ratio 2), 95 %, driver 1e-5, driven 4e-5, coupling 1e-6 kg·m²,
			// belt 0.2 kg.
			BeltPulleyUnderTest bp = new BeltPulleyUnderTest();
			bp.setValue(BeltPulley.DR_DIAMETER, 50, 2);
			bp.setValue(BeltPulley.DN_DIAMETER, 100, 2);
			bp.setValue(BeltPulley.EFFICIENCY, 95, 1);
			bp.setValue(BeltPulley.DR_INERTIA, 1e-5f, 8);
			bp.setValue(BeltPulley.DN_INERTIA, 4e-5f, 8);
			bp.setValue(BeltPulley.COUPLING_INERTIA, 1e-6f, 8);
			bp.setValue(BeltPulley.BELT_MASS, 0.2f, 1);
			bp.InputReflections = load.OutputReflections;
			Assert.True(bp.Valid);
			bp.computeReflections();
			Segment m = bp.OutputReflections.items(0);

			// ω = 100·2 = 200 rad/s, α = 1000·2 = 2000 rad/s²
			Near(200, m.getSIValue(SegmentRotaryReflections.FINAL_VELOCITY));
			Near(2000, m.getSIValue(SegmentRotaryReflections.ACCELERATION));
			// J = 1e-5 + 4e-5/2² + 0.2·0.025² + 0.01/2² + 1e-6 = 1.45e-4 + 2.5e-3 + 1e-6 = 2.646e-3 kg·m²
			Near(2.646e-3, m.getSIValue(SegmentRotaryReflections.TOTAL_INERTIA));
			// The load's 0.5 N·m losses reach the motor as 0.5/2 ÷ 0.95 = 0.263158 N·m.
			Near(0.5 / 2 / 0.95, m.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE));
			// peak = (2.645e-3·2000 + 0.25) ÷ 0.95 + 1e-6·2000 = 5.831579 + 0.002 = 5.833579 N·m
			Near((2.645e-3 * 2000 + 0.25) / 0.95 + 0.002, m.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));
		}

		[Fact]
		public void UserDefinedGearBox_ReflectsEachTorqueThroughItsRatioAndEfficiency()
		{
			// The lead screw's accelerating segment, taken as a full S-curve, through a 2:1 gearbox
			// of 80 %, 2e-5 kg·m², coupling 1e-6 kg·m².
			LeadScrewUnderTest ls = LeadScrewOnLoad();
			ls.OutputReflections.items(0).CurveType = MotionSegment.CURVE_S_FULL;
			UserDefinedGearBoxUnderTest gb = new UserDefinedGearBoxUnderTest();
			gb.setValue(UserDefinedGearBox.REDUCTION_RATIO, 2, 1);
			gb.setValue(UserDefinedGearBox.EFFICIENCY, 80, 1);
			gb.setValue(UserDefinedGearBox.GEARBOX_INERTIA, 2e-5f, 8);
			gb.setValue(UserDefinedGearBox.COUP_INERTIA, 1e-6f, 8);
			gb.InputReflections = ls.OutputReflections;
			gb.computeReflections();
			Segment i = ls.OutputReflections.items(0);
			Segment m = gb.OutputReflections.items(0);

			// α = 2·1256.637; J = (12·(p/2π)² + 1.5e-5)/2² + 2e-5; the motor drives, so each load
			// torque is halved and divided by 0.8.
			double alpha = 2 * 1256.637, acc = ((12 * Lead * Lead + 1.5e-5) / 4 + 2e-5) * alpha;
			Near(alpha, m.getSIValue(SegmentRotaryReflections.ACCELERATION));
			Near(58.86 * Lead / 0.9 / 2 / 0.8, m.getSIValue(SegmentRotaryReflections.GRAVITATIONAL_TORQUE));
			Near(10.19479 * Lead / 0.9 / 2 / 0.8, m.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE));
			Near(acc, m.getSIValue(SegmentRotaryReflections.ACCELERATION_TORQUE));
			// The gearbox loses a quarter of the acceleration torque on top, with the screw's own
			// losses reflected through it.
			Near(acc * 0.25, m.getSIValue(SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE));
			double loss = i.getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE) / 2 / 0.8 + acc * 0.25;
			Near(loss, m.getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE));
			// A full S-curve peaks at twice the acceleration torque, its RMS is 1.154701 times it.
			double run = loss + (20 + 58.86) * Lead / 0.9 / 2 / 0.8 + 1e-6 * alpha;
			Near(run + 2 * acc, m.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));
			Near(run + 1.154701 * acc, m.getSIValue(SegmentRotaryReflections.RMS_TOTAL_TORQUE));
		}

		[Fact]
		public void ComputeReflections_BeforeInputReflections_ThrowsSizingException()
		{
			Assert.Throws<SizingException>(() => new LeadScrew().computeReflections());
			Assert.Throws<SizingException>(() => new BeltPulley().computeReflections());
		}

		[Fact]
		public void Valid_IsFalseUntilTheDividingParametersAreGiven()
		{
			LeadScrew ls = new LeadScrew();
			Assert.False(ls.Valid);              // no pitch
			ls.setValue(LeadScrew.PITCH, 5, 2);
			Assert.True(ls.Valid);
			ls.setValue(LeadScrew.EFFICIENCY, 0, 1);
			Assert.False(ls.Valid);

			BeltPulley bp = new BeltPulley();
			bp.setValue(BeltPulley.DR_DIAMETER, 50, 2);
			Assert.False(bp.Valid);              // no driven diameter
			bp.setValue(BeltPulley.DN_DIAMETER, 100, 2);
			Assert.True(bp.Valid);
		}

		[Fact]
		public void SetSIValue_KeepsTheValueGivenInSI_InTheUnitNamed()
		{
			// 0.05 m kept in mm: 50 mm.
			BeltPulley bp = new BeltPulley();
			bp.setSIValue(BeltPulley.DR_DIAMETER, 0.05f, 2);
			Near(0.05, bp.getSIValue(BeltPulley.DR_DIAMETER));
			Assert.Equal(2, bp.getUnitID(BeltPulley.DR_DIAMETER));
		}
	}
}
