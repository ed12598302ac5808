using System;
using System.Collections;
using quavavia.accessories;
using quavavia.mechanicalcomponent;
using quavavia.shunt;
using quavavia.sizing;
using sellaro.exception;
using sellaro.mechanicalcomponent;
using sellaro.motionprofile;
using sellaro.sizing;
using sellaro.units;
using Xunit;

namespace Sizing.Tests
{
	// A linear axis as the load and reduction pages describe it: a linear load on a quavavia lead screw.
	static class Axis
	{
		internal static void Near(double expected, double actual)
		{
			Assert.InRange(actual, expected - Math.Abs(expected) * 1e-4 - 1e-6, expected + Math.Abs(expected) * 1e-4 + 1e-6);
		}

		internal static MSLeadScrew Screw(float kg, float thrustN, float efficiency, float carKg, float screwKgMm2,
			float couplingKgMm2, float mu, float deg, params LinearSegment[] segs)
		{
			LinearLoad load = new LinearLoad();
			LinearLoadParameter lp = new LinearLoadParameter();
			lp.setLoad(kg, 1);
			lp.setThrust(thrustN, 1);
			load.LoadParameters = lp;
			MotionProfile p = new MotionProfile();
			for (int i = 0; i < segs.Length; i++)
				p.addSegment(segs[i], i + 1);
			load.MotionProfile = p;
			load.computeReflections();

			MSLeadScrew ls = new MSLeadScrew();
			ls.setValue(LeadScrew.PITCH, 10, 2);              // mm/rev
			ls.setValue(LeadScrew.EFFICIENCY, efficiency, 1);
			ls.setValue(LeadScrew.CAR_MASS, carKg, 1);
			ls.setValue(LeadScrew.INERTIA, screwKgMm2, 1);
			ls.setValue(LeadScrew.COUPLING_INERTIA, couplingKgMm2, 1);
			ls.setValue(LeadScrew.COF_FRICTION, mu, 1);
			ls.setValue(LeadScrew.ORIENTATION, deg, 2);
			ls.InputReflections = load.OutputReflections;
			Assert.True(ls.Valid);
			ls.computeReflections();
			return ls;
		}

		// 10 kg, 20 N thrust on a 10 mm screw at 30°, 90 %, 2 kg carriage, screw 10 and coupling 5 kg·mm², μ 0.1;
		// 0→0.2 m/s at 2 m/s², run, then the given stop from 0.2 m/s.
		internal static MSLeadScrew Inclined(LinearSegment stop)
		{
			return Screw(10, 20, 90, 2, 10, 5, 0.1f, 30,
				MechanicalComponentTests.Seg<LinearSegment>(0, 0.2f, 0.1f, 0.01f, 2),
				MechanicalComponentTests.Seg<LinearSegment>(0.2f, 0.2f, 0.5f, 0.1f, 0),
				stop);
		}

		internal static Parameter Param(DBPersistent o, string name)
		{
			IEnumerator e = o.ParameterEnumerator;
			while (e.MoveNext())
				if (((Parameter)e.Current).Name == name)
					return (Parameter)e.Current;
			throw new Xunit.Sdk.XunitException("no parameter " + name);
		}
	}

	public class SizingStringFactoryTests
	{
		// SystemSizing.ini [UserInfo] as shipped.
		const string IniUserInfo = "CmpSizeUserInfo=DATA0='quavavia.sizing.MSUserInfo<>APPLNAME=1~~0~1~999~false<>COMPANYNAME=1~~0~1~999~false<>CONTACTNAME=1~~0~1~999~false<>PHONE=1~~0~1~999~false<>FAX=1~~0~1~999~false<>ADDRESS=1~~0~1~999~false<>CUSTEMAIL=1~~0~1~999~false<>REP=1~~0~1~999~false<>PREPFROM=1~~0~1~999~false<>PREPPHONE=1~~0~1~999~false<>PREPEMAIL=1~~0~1~999~false<>NOTES=1~~0~1~999~false'#$@#!!#";

		[Fact]
		public void UserInfoPageString_ReadsChangesAndReadsBack()
		{
			MSUserInfo info = new SizingStringFactory(IniUserInfo, "").loadUserInfo(1);
			Assert.Equal("", info.getStringVal(UserInfo.COMPANYNAME));
			Assert.False(Axis.Param(info, UserInfo.COMPANYNAME).IsEntered);

			info.setParameter(UserInfo.COMPANYNAME, new Parameter(UserInfo.COMPANYNAME, 1, "Acme & Sons, Inc.", 0, 1, 999, true));
			SizingStringFactory writer = new SizingStringFactory("", "");
			writer.saveUserInfo(1, info);
			string written = writer.CurrentString;
			Assert.StartsWith("CmpSizeUserInfo=DATA0='quavavia.sizing.MSUserInfo<>", written);
			Assert.EndsWith("'#$@#!!#", written);

			MSUserInfo back = new SizingStringFactory(written, "").loadUserInfo(1);
			Assert.Equal("Acme & Sons, Inc.", back.getStringVal(UserInfo.COMPANYNAME));
			Assert.True(Axis.Param(back, UserInfo.COMPANYNAME).IsEntered);
			Assert.Equal("", back.getStringVal(UserInfo.NOTES));
			Assert.Equal(999, Axis.Param(back, UserInfo.NOTES).UnitEntityID);
		}

		[Fact]
		public void MissingSectionOrAForeignClassName_IsRejectedWithDataException()
		{
			// The INI's [Units] string has no user info.
			SizingStringFactory units = new SizingStringFactory("CmpSizeUnitsSelection=DATA0='sellaro.units.UnitSelection<>UNITSYSTEM=1~CUSTOM~0~0~0~true'#$@#!!#", "");
			Assert.Throws<DataException>(() => units.loadUserInfo(1));
			// A class that exists but is not a DBPersistent, and one that exists nowhere, are not built from stored data.
			Assert.Throws<DataException>(() => new SizingStringFactory(IniUserInfo.Replace("quavavia.sizing.MSUserInfo", "System.IO.FileInfo"), "").loadUserInfo(1));
			Assert.Throws<DataException>(() => new SizingStringFactory(IniUserInfo.Replace("quavavia.sizing.MSUserInfo", "quavavia.sizing.NoSuchInfo"), "").loadUserInfo(1));
		}

		[Fact]
		public void InertiaData_GivesEachShapeOfTheCalculatorWithItsFigures()
		{
			// What the calculator stores for a field (StoreInertiaData): a steel shaft, 50 by 100 mm,
			// m = 7850 π 0.025² 0.1 = 1.541 kg, J = ½ m r² = 0.0004817 kg-m²; and a steel tube, 50
			// and 40 mm by 100 mm, m = 7850 π (0.025² - 0.02²) 0.1 = 0.5549 kg,
			// J = ½ m (r1² + r2²) = 0.0002844 kg-m².
			string shaft = "INC0=10@@@TYPE~2~~0~1~999~true< >DESCRIPTION~1~Shaft~1~1~1~true< >INERTIA~2~~0.0004817~1~11~true< >OUTER_DIA~2~~0.05~1~1~true< >LENGTH~2~~0.1~1~1~true< >MASS~2~~1.541~1~8~true< >MATERIAL_ID~2~~1~1~999~true< >DENSITY~2~~7850~1~23~true< >ENTRY_TYPE~2~~2~1~999~true< >EFFECT_ON_NET~2~1~1~1~999~true";
			string tube = "INC1=11@@@TYPE~2~~1~1~999~true< >DESCRIPTION~1~Tube~1~1~1~true< >INERTIA~2~~0.0002844~1~11~true< >OUTER_DIA~2~~0.05~1~1~true< >INNER_DIA~2~~0.04~1~1~true< >LENGTH~2~~0.1~1~1~true< >MASS~2~~0.5549~1~8~true< >MATERIAL_ID~2~~1~1~999~true< >DENSITY~2~~7850~1~23~true< >ENTRY_TYPE~2~~2~1~999~true< >EFFECT_ON_NET~2~1~1~1~999~true";

			InertiaOfField field = new SizingStringFactory("", "").loadInertiaOfFieldFromString(1, "2$$$" + shaft + "$@#!$@#!" + tube);

			Assert.Equal(2, field.ComponentCount);
			InertiaSolidCylinder solid = Assert.IsType<InertiaSolidCylinder>(field.getComponent(0));
			Assert.Equal("Shaft", solid.getStringValue(InertiaComponent.DESCRIPTION));
			Assert.Equal(new[] { 0.05f, 0.1f, 1.541f, 0.0004817f }, new[] { solid.getValue(InertiaSolidCylinder.OUTER_DIA), solid.getValue(InertiaSolidCylinder.LENGTH), solid.getValue(InertiaComponent.MASS), solid.getValue(InertiaComponent.INERTIA) });
			InertiaHollowCylinder hollow = Assert.IsType<InertiaHollowCylinder>(field.getComponent(1));
			Assert.Equal(new[] { 0.05f, 0.04f, 0.5549f, 0.0002844f }, new[] { hollow.getValue(InertiaHollowCylinder.OUTER_DIA), hollow.getValue(InertiaHollowCylinder.INNER_DIA), hollow.getValue(InertiaComponent.MASS), hollow.getValue(InertiaComponent.INERTIA) });
			Assert.Throws<DataException>(() => new SizingStringFactory("", "").loadInertiaOfFieldFromString(1, ""));
		}
	}

	public class MSLeadScrewTests
	{
		// Lead L = p/2π = 0.01/2π m/rad; moving mass 12 kg; gravity 12·9.81·sin30 = 58.86 N,
		// friction 0.1·12·9.81·cos30 = 10.19479 N. Only the load's mass is efficiency-scaled; screw and
		// coupling (1.5e-5 kg·m²) are added outside.
		const double L = 0.01 / (2 * Math.PI);

		[Fact]
		public void LeadScrew_ReflectsTheProfile_DrivingThenBackDriven()
		{
			MSLeadScrew ls = Axis.Inclined(MechanicalComponentTests.Seg<LinearSegment>(0.2f, 0, 0.025f, 0.0025f, -8));
			Segment m = ls.OutputReflections.items(0);
			// ω = 0.2/L = 125.66 rad/s, α = 2/L = 1256.6 rad/s², J = 12·L² + 1.5e-5 = 4.5396e-5 kg·m²
			Axis.Near(125.6637, m.getSIValue(SegmentRotaryReflections.FINAL_VELOCITY));
			Axis.Near(1256.637, m.getSIValue(SegmentRotaryReflections.ACCELERATION));
			Axis.Near(12 * L * L + 1.5e-5, m.getSIValue(SegmentRotaryReflections.TOTAL_INERTIA));
			// The motor drives (η divides): gravity 58.86·L/0.9 = 0.104088, friction 10.19479·L/0.9 = 0.018028 N·m.
			Axis.Near(58.86 * L / 0.9, m.getSIValue(SegmentRotaryReflections.GRAVITATIONAL_TORQUE));
			Axis.Near(10.19479 * L / 0.9, m.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE));
			// Acceleration torque 12·2·L = 0.038197 N·m; its efficiency loss (1/0.9 - 1) goes to the load loss.
			Axis.Near(24 * L, m.getSIValue(SegmentRotaryReflections.ACCELERATION_TORQUE));
			Axis.Near(10.19479 * L / 0.9 + 24 * L * (1 / 0.9 - 1), m.getSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE));
			// total = (24 + 20 + 58.86 + 10.19479)·L/0.9 + 1.5e-5·1256.637 = 0.199924 + 0.018850 = 0.218774 N·m
			Axis.Near(113.05479 * L / 0.9 + 1.5e-5 * 1256.637, m.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));

			// Stop at -8 m/s²: F = -96 + 89.05479 = -6.94521 N against a positive speed, so the load drives the
			// screw and η multiplies: -6.94521·L·0.9 - 1.5e-5·5026.548 = -0.009948 - 0.075398 = -0.085347 N·m.
			Segment stop = ls.OutputReflections.items(2);
			Axis.Near(20 * L * 0.9, stop.getSIValue(SegmentRotaryReflections.THRUST_TORQUE));
			Axis.Near(-6.94521 * L * 0.9 - 1.5e-5 * 5026.548, stop.getSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE));
		}
	}

	// computeShuntRequirement writes its trace to C:\ShuntDetail.txt, as the results page runs it.
	public class ShuntCalculatorTests
	{
		static ShuntCalculator Calculator(MSLeadScrew ls, float motorInertia)
		{
			ShuntCalculator calc = new ShuntCalculator();
			calc.setm_objRotReflection(ls.OutputReflections);
			calc.setm_objAppPreferences(new MSPreferences()); // SAFEMARG_SHUNT "10" (%)
			calc.setm_fltMotorInertia(motorInertia);
			return calc;
		}

		static AmplifierData Drive(float capacitance, int shuntOn, float intCont, float intPeak, float extCont, float extPeak)
		{
			AmplifierData amp = new AmplifierData();
			amp.setm_fltCapacitance(capacitance);
			amp.setm_intVShuntOn(shuntOn);
			ShuntData internalShunt = new ShuntData();
			internalShunt.setm_intType(ShuntData.SHUNT_INTERNAL);
			internalShunt.setm_fltContPowerCapacity(intCont);
			internalShunt.setm_fltPeakPowerCapacity(intPeak);
			amp.setm_objInternalShunt(internalShunt);
			amp.setm_fltContPowerLimit(extCont);
			amp.setm_fltPeakPowerLimit(extPeak);
			return amp;
		}

		[Fact]
		public void DriveOnlyProfile_SendsNothingToTheShunt()
		{
			// The inclined axis stopping gently (-2 m/s²): F = -24 + 89.05 N stays positive, the motor drives throughout.
			MSLeadScrew ls = Axis.Inclined(MechanicalComponentTests.Seg<LinearSegment>(0.2f, 0, 0.1f, 0.01f, -2));
			ShuntCalculator calc = Calculator(ls, 1e-5f);
			AmplifierData amp = Drive(1000, 390, 20, 2500, 200, 7000);
			calc.computeShuntRequirement(amp, 230);
			// 0.5e-6·1000·(390² - (230·√2)²) = 0.5e-3·(152100 - 105800) = 23.15 J
			Axis.Near(23.15, amp.getm_fltAmpEnergyLimit());
			Assert.Equal(0, amp.getm_fltExcessEnergy());
			Assert.Equal(0, amp.getm_fltTotalRegenEnergy());
			Assert.Equal(0, amp.getm_fltContPowerRequirement());
			Assert.Equal(0, amp.getm_fltPeakPowerRequirement());
			Assert.Equal("Not Required", calc.getShuntAvailabliltyMessage(amp));
		}

		[Fact]
		public void RegeneratingStop_SpillsWhatTheBusCannotHold()
		{
			// Horizontal 100 kg on a 10 mm screw, 100 %, no friction: 0→0.5 m/s in 0.1 s, back to 0 in 0.1 s, 0.3 s dwell.
			MSLeadScrew ls = Axis.Screw(100, 0, 100, 0, 0, 0, 0, 0,
				MechanicalComponentTests.Seg<LinearSegment>(0, 0.5f, 0.1f, 0.025f, 5),
				MechanicalComponentTests.Seg<LinearSegment>(0.5f, 0, 0.1f, 0.025f, -5),
				MechanicalComponentTests.Seg<LinearSegment>(0, 0, 0.3f, 0, 0));
			ShuntCalculator calc = Calculator(ls, 1e-4f);
			AmplifierData amp = Drive(500, 390, 10, 1000, 200, 7000);
			calc.computeShuntRequirement(amp, 230);
			// The stop returns the kinetic energy of load and rotor: ½·100·0.5² + ½·1e-4·(0.5·2π/0.01)² = 12.5 + 4.9348 = 17.4348 J.
			// Bus: 0.5e-6·500·(152100 - 105800) = 11.575 J; the shunt takes 17.4348 - 11.575 = 5.8598 J in 0.1 s (58.598 W),
			// 11.7196 W over the 0.5 s cycle. The second cycle starts with a full bus, the drive empties it, the same repeats.
			Axis.Near(11.575, amp.getm_fltAmpEnergyLimit());
			Axis.Near(-17.4348, amp.getm_fltTotalRegenEnergy());
			Axis.Near(5.8598, amp.getm_fltExcessEnergy());
			Axis.Near(58.598, amp.getm_fltPeakPowerRequirement());
			Axis.Near(11.7196, amp.getm_fltContPowerRequirement());
			// The internal 10 W shunt is too small; the drive's 200 W / 7000 W external limits keep a 10 % margin.
			Assert.Equal("Required", calc.getShuntAvailabliltyMessage(amp));
		}

		[Fact]
		public void ShuntMessage_InternalShuntNeedsTheSafetyMargin_ElseTheDriveLimitsDecide()
		{
			ShuntCalculator calc = new ShuntCalculator();
			calc.setm_objAppPreferences(new MSPreferences());
			// 15 W of a 20 W internal shunt leaves 25 %, 1000 of 2500 W leaves 60 %: enough.
			AmplifierData roomy = Drive(1000, 390, 20, 2500, 200, 7000);
			roomy.setm_fltContPowerRequirement(15);
			roomy.setm_fltPeakPowerRequirement(1000);
			Assert.Equal("Not Required", calc.getShuntAvailabliltyMessage(roomy));
			// 14 W of 15 W leaves 6.7 % < 10 %, and a drive with no external shunt limits (0 W) is overloaded.
			AmplifierData noExternal = Drive(1400, 390, 15, 1500, 0, 0);
			noExternal.setm_fltContPowerRequirement(14);
			noExternal.setm_fltPeakPowerRequirement(1000);
			Assert.Equal("Drive Overload", calc.getShuntAvailabliltyMessage(noExternal));
		}
	}

	public class AppUnitConverterTests
	{
		// A lead screw as a page stores it, in English units: 0.5 in/rev, 10 lb carriage, 2 lb-in² screw, 30°, 90 %.
		const string EnglishScrew = "CmpSizeMechanicalComponentParameters=COMP1='quavavia.mechanicalcomponent.MSLeadScrew<>CAR_MASS=2~~10~4~8~true<>PITCH=2~~0.5~4~26~true<>INERTIA=2~~2~4~11~true<>EFFICIENCY=2~~90~1~999~true<>ORIENTATION=2~~30~2~2~true'#$@#!!#";

		static MechanicalComponent Read(string section)
		{
			return new SizingStringFactory(section, "").loadMechanicalComponent(1, 1);
		}

		[Fact]
		public void ComponentValues_GoToTheSelectedUnitSystem_SameQuantity()
		{
			AppUnitConverter converter = new AppUnitConverter();
			ArrayList saved = new ArrayList();
			IEnumerator e = new UnitSelection().ParameterEnumerator;
			while (e.MoveNext())
				saved.Add(e.Current);
			try
			{
				// English → SI (the defaults): 0.5 in = 0.0127 m, 10 lb = 4.535924 kg, 2 lb-in² = 2·0.00029264 kg·m², 30° = 0.523599 rad.
				string si = converter.convertStringData(EnglishScrew);
				Assert.StartsWith("CmpSizeMechanicalComponentParameters=COMP1='quavavia.mechanicalcomponent.MSLeadScrew<>", si);
				MechanicalComponent c = Read(si);
				Axis.Near(0.0127, c.getValue(LeadScrew.PITCH));
				Assert.Equal(1, c.getUnitID(LeadScrew.PITCH));
				Axis.Near(4.535924, c.getValue(LeadScrew.CAR_MASS));
				Assert.Equal(1, c.getUnitID(LeadScrew.CAR_MASS));
				Axis.Near(2 / 3417.171898, c.getValue(LeadScrew.INERTIA));
				Assert.Equal(8, c.getUnitID(LeadScrew.INERTIA));
				Axis.Near(Math.PI / 6, c.getValue(LeadScrew.ORIENTATION));
				Axis.Near(90, c.getValue(LeadScrew.EFFICIENCY));

				// The units page's English selection (as UnitPage reads it) makes English the target: SI → English.
				new SizingStringFactory("CmpSizeUnitsSelection=DATA0='sellaro.units.UnitSelection<>EntityID5=2~~0.0~4~5~true<>EntityID23=2~~0.0~4~23~true<>EntityID11=2~~0.0~4~11~true<>EntityID8=2~~0.0~4~8~true<>EntityID10=2~~0.0~4~10~true<>EntityID22=2~~0.0~1~22~true<>EntityID9=2~~0.0~3~9~true<>EntityID1=2~~0.0~4~1~true<>EntityID12=2~~0.0~2~12~true<>EntityID7=2~~0.0~1~7~true<>EntityID3=2~~0.0~4~3~true<>EntityID27=2~~0.0~1~27~true<>UNITSYSTEM=1~ENGLISH~0~0~0~true<>'#$@#!!#", "").loadUnitsSelection(1);
				MechanicalComponent back = Read(converter.convertStringData(si));
				Axis.Near(10, back.getValue(LeadScrew.CAR_MASS));
				Assert.Equal(4, back.getUnitID(LeadScrew.CAR_MASS));
				Axis.Near(2, back.getValue(LeadScrew.INERTIA));
				Assert.Equal(4, back.getUnitID(LeadScrew.INERTIA));
			}
			finally
			{
				UnitSelection restore = new UnitSelection();
				foreach (Parameter p in saved)
					restore.setParameter(p.Name, p);
			}
		}

		[Fact]
		public void LoadPageSection_TheLoadIsConvertedToo()
		{
			// The load page keeps the load as COMP0 (here 10 g); it converts to 0.01 kg.
			string converted = new AppUnitConverter().convertStringData(
				"CmpSizeMechanicalComponentParameters=COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~10~2~8~false'#$@#!!#");
			Load load = new SizingStringFactory(converted, "").loadLoadComponent(1);
			Parameter mass = Axis.Param(load, LinearLoadParameter.LOAD);
			Axis.Near(0.01, mass.FloatValue);
			Assert.Equal(1, mass.UnitID);
		}
	}

	public class PriratorMotorSelectorTests
	{
		// The selection page's choice of a user-defined motor and drive.
		const string UserDefined = "CmpSizeSelectorParameters=DATA0='quavavia.accessories.MSPreferences<>WITH_BRAKE=1~No~0~0~0~true<>SELECTION_TYPE=1~USERDEFINED~0~0~0~true<>SAFEMARG_RATIO=1~10000~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~15~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~15~0~0~0~true<>SAFEMARG_SPEED=1~15~0~0~0~true<>'#$@#!!#"
			+ "CmpSizeUserDefinedApp=DATA0='sellaro.sizing.PriraTorUserDefinedApp<>MOTOR_NAME=1~USERDEFINED~0~1~1~true'#$@#!!#";

		[Fact]
		public void RmsSpeed_WeighsEachSegmentByItsTime()
		{
			// The screw turns 0→125.66 rad/s in 0.1 s, runs 0.5 s and stops in 0.1 s: mean squares
			// ω²/3, ω², ω²/3, so the RMS speed is ω·sqrt((0.1/3 + 0.5 + 0.1/3) / 0.7) = 113.06 rad/s.
			PriratorMotorSelector selector = new PriratorMotorSelector();
			selector.Reflections = Axis.Inclined(MechanicalComponentTests.Seg<LinearSegment>(0.2f, 0, 0.1f, 0.01f, -2)).OutputReflections;
			selector.ApplicationPreferences = UserDefined;
			selector.initializeResources();
			selector.ComputeSolutions();
			Axis.Near(125.6637 * Math.Sqrt((0.1 / 3 + 0.5 + 0.1 / 3) / 0.7), selector.getSolution(0).ContinuousPoint.XValue);
		}
	}

	public class LeftBarTests
	{
		[Fact]
		public void StandaloneRun_WritesTheWholeBar()
		{
			// The bar's own Main, as its standalone run does it, into a presentation folder of the test's.
			string folder = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "LeftBarTests");
			System.IO.Directory.CreateDirectory(System.IO.Path.Combine(folder, "SystemSizing", "template"));
			quavavia.velsavan.LeftBar page = new quavavia.velsavan.LeftBar();
			string previous = page.PresentationPath;
			try
			{
				page.PresentationPath = folder;
				quavavia.velsavan.LeftBar.Main(new string[0]);
				string bar = System.IO.File.ReadAllText(System.IO.Path.Combine(folder, "SystemSizing", "template", "leftbar.htm"));
				Assert.StartsWith("<table width=95% border=0 cellspacing=0 cellpadding=0 bgcolor=#007B52>", bar);
				Assert.EndsWith("</td></tr></table>\r\n", bar);
			}
			finally { page.PresentationPath = previous; }
		}
	}
}
