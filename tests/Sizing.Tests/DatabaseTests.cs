using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.IO;
using quavavia;
using quavavia.accessories;
using quavavia.feedback;
using quavavia.quicksearch;
using sellaro.dal;
using sellaro.exception;
using sellaro.sizing;
using Xunit;

namespace Sizing.Tests
{
	// The seed (003_GaldeMex/src/Data/NordaZa.sql), combination: motor (family) / drive (family) / voltage id:
	// 1 AKM-M1(1)/DSA-06(1)/1  2 AKM-M1/DSA-06/3  3 AKM-M1/MMC-SD-2.4-230(2)/2  4 AKM-M2(1)/MMC-SD-1.3-460(2)/6
	// 5 AKM-M2/MMC-SD-1.3-460/4  6 DDR-M1(3, no brake)/MMC-SD-1.3-460/5  7 YSM-M1(7)/DSA-06/1  8 YSM-M1/MMC-SD-2.4-230/3
	static class Db
	{
		/// <summary>
		/// Each filter takes one id, several ids joined by '$' ("1$7" is AKM or YSM in the seed),
		/// or "-999", which leaves that filter open, as NoFilter_FetchesEveryCombination shows with
		/// all 8 combinations.
		/// </summary>
		internal static string Prefs(string motorFilter, string driveFilter, string voltage, string withBrake)
		{
			MSPreferences p = new MSPreferences();
			p.setParameter(MSPreferences.MOTOR_FILTER, new Parameter(MSPreferences.MOTOR_FILTER, 1, motorFilter, 0, 0, 0, true));
			p.setParameter(MSPreferences.DRIVE_FILTER, new Parameter(MSPreferences.DRIVE_FILTER, 1, driveFilter, 0, 0, 0, true));
			p.setParameter(MSPreferences.VOLTAGE, new Parameter(MSPreferences.VOLTAGE, 1, voltage, 0, 0, 0, true));
			p.setParameter(MSPreferences.WITH_BRAKE, new Parameter(MSPreferences.WITH_BRAKE, 1, withBrake, 0, 0, 0, true));
			SizingStringFactory f = new SizingStringFactory("", "");
			// The preferences are saved under 1 and read back as the factory's serialized string,
			// which is the form the selector's ApplicationPreferences setter takes.
			f.savePreferences(1, p);
			return f.CurrentString;
		}

		// What the quick search page sends: the five filters and the performance wanted.
		internal static SearchCriteria Criteria(string motorFamily, string ampFamily, string motorModel, string ampModel, string voltage)
		{
			SearchCriteria c = new SearchCriteria();
			c.setParameter(SearchCriteria.MOTOR_FAMILY, new Parameter(SearchCriteria.MOTOR_FAMILY, 1, motorFamily, 0, 0, 0, true));
			c.setParameter(SearchCriteria.AMP_FAMILY, new Parameter(SearchCriteria.AMP_FAMILY, 1, ampFamily, 0, 0, 0, true));
			c.setParameter(SearchCriteria.MOTOR_MODEL, new Parameter(SearchCriteria.MOTOR_MODEL, 1, motorModel, 0, 0, 0, true));
			c.setParameter(SearchCriteria.AMP_MODEL, new Parameter(SearchCriteria.AMP_MODEL, 1, ampModel, 0, 0, 0, true));
			c.setParameter(SearchCriteria.VOLTAGE, new Parameter(SearchCriteria.VOLTAGE, 1, voltage, 0, 0, 0, true));
			// The brake filter is fixed to "No", so quick-search tests never drop motors without a
			// brake version.
			c.setParameter(SearchCriteria.WITH_BRAKE, new Parameter(SearchCriteria.WITH_BRAKE, 1, "No", 0, 0, 0, true));
			// Performance values with their ± % and units: N·m (entity 10, unit 3), rpm (4, 4), kg·m² (11, 8).
			object[,] perf = { { SearchCriteria.PEAK_TORQUE, 2f, 10 }, { SearchCriteria.CONT_TORQUE, 1f, 10 }, { SearchCriteria.PEAK_TORQUE_SPEED, 0f, 4 },
				{ SearchCriteria.CONT_TORQUE_SPEED, 0f, 4 }, { SearchCriteria.MAX_SPEED, 3000f, 4 }, { SearchCriteria.ROTOR_INERTIA, 1e-4f, 11 } };
			for (int i = 0; i < perf.GetLength(0); i++)
			{
				int entity = (int)perf[i, 2];
				// The unit follows the entity: 10 gives 3, 4 gives 4, and any other gives 8, so
				// ROTOR_INERTIA with entity 11 gets unit 8.
				c.setParameter((string)perf[i, 0], new Parameter((string)perf[i, 0], 2, "10", (float)perf[i, 1], entity == 10 ? 3 : entity == 4 ? 4 : 8, entity, true));
			}
			return c;
		}

		internal static SystemSizingSelector Sizing(string prefs)
		{
			SystemSizingSelector s = new SystemSizingSelector();
			// Every sizing run gets the same load: the output reflections of an inclined axis
			// moved by one linear segment.
			s.Reflections = Axis.Inclined(MechanicalComponentTests.Seg<sellaro.motionprofile.LinearSegment>(0.2f, 0, 0.025f, 0.0025f, -8)).OutputReflections;
			s.initializeResources();
			s.ApplicationPreferences = prefs;
			// closeResources runs in finally so the connection is closed even when
			// ComputeSolutions throws, as the SizingException in the empty-result test does.
			try { s.ComputeSolutions(); }
			finally { s.closeResources(); }
			return s;
		}

		internal static QSSelector QuickSearch(SearchCriteria c)
		{
			QSSelector s = new QSSelector();
			s.SearchCriteria = c;
			s.initializeResources();
			try { s.ComputeSolutions(); }
			finally { s.closeResources(); }
			return s;
		}

		// "motor/drive/voltage text" of every fetched solution, sorted.
		internal static string[] Fetched(SystemSizingSelector s)
		{
			List<string> all = new List<string>();
			for (int i = 0; i < s.TotalSolutionCount; i++)
			{
				SystemSizingSolution sol = (SystemSizingSolution)s.getSolution(i);
				// The voltage comes from the SYS_VOLTAGE parameter's StringValue, and a combined
				// rating keeps its slash, so an entry can hold three slashes, as in
				// "AKM-M1/MMC-SD-2.4-230/115/230".
				all.Add(sol.getStringValue("MOTORMODEL") + "/" + sol.getStringValue("DRIVEMODEL") + "/" + sol.getParameter("SYS_VOLTAGE").StringValue);
			}
			// Ordinal sorting makes the expected arrays independent of the order in which the
			// selector returns solutions.
			all.Sort(StringComparer.Ordinal);
			return all.ToArray();
		}

		// Runs body against a copy of the seed with extraSql applied, found through |DataDirectory|.
		internal static void WithDatabase(string extraSql, Action body)
		{
			// A fresh GUID-named folder holds no database file, so the first open builds one from
			// the scripts copied in below.
			string dir = Path.Combine(Path.GetTempPath(), "nordaza-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(Path.Combine(dir, "Data"));
			File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "NordaZa.sql"), Path.Combine(dir, "Data", "NordaZa.sql"));
			File.WriteAllText(Path.Combine(dir, "Data", "zz_change.sql"), extraSql);
			AppDomain.CurrentDomain.SetData("DataDirectory", dir);
			try { body(); }
			finally
			{
				AppDomain.CurrentDomain.SetData("DataDirectory", null);
				Directory.Delete(dir, true);
			}
		}
	}

	public class DataAccessTests
	{
		[Fact]
		public void VersionRowAndTableCount_AreReadFromTheDatabase()
		{
			StdDataAccess dal = new StdDataAccess();
			dal.openConnection();
			try
			{
				OleDbDataReader version = dal.getDataReader("Select * from version");
				Assert.True(version.Read());
				// Convert.ToString makes the check hold whether the column comes back as a number
				// or as text.
				Assert.Equal("5", Convert.ToString(version["MAJORVERSION"]));
				Assert.Equal("2.1", Convert.ToString(version["MINORVERSION"]));
				// The reader is closed before getCount issues the next query on the same
				// connection.
				version.Close();
				// These three feedback types are the three encoders that Feedback reports in the
				// tests below.
				Assert.Equal(3, dal.getCount("PL_Feedback_Type"));
				Assert.Equal(7, dal.getCount("Pl_MotorFamily"));
			}
			finally { dal.closeConnection(); }
		}
	}

	public class SystemSizingSelectorTests
	{
		[Fact]
		public void MotorFamilyDriveFamilyAndVoltageFilter_FetchesMatchingCombinationsWithTheirCurves()
		{
			// AKM or YSM motors, MMC-SD drives, 230 V (id 3, which also takes the 115/230 ratings, id 2): combinations 3 and 8.
			SystemSizingSelector s = Db.Sizing(Db.Prefs("1$7", "2", "3", "No"));
			Assert.Equal(new[] { "AKM-M1/MMC-SD-2.4-230/115/230", "YSM-M1/MMC-SD-2.4-230/230" }, Db.Fetched(s));
			for (int i = 0; i < s.TotalSolutionCount; i++)
			{
				SystemSizingSolution sol = (SystemSizingSolution)s.getSolution(i);
				// Each solution has its own curves: 4 points, the peak falling to half the peak stall torque at the rated speed.
				Assert.Equal(4, sol.ContinuousCurve.NoOfPoints);
				Assert.Equal(4, sol.PeakCurve.NoOfPoints);
				bool akm = sol.getStringValue("MOTORMODEL") == "AKM-M1";
				// getPoint counts from 1, so points 1 and 4 are the first and last of the four.
				Axis.Near(akm ? 3.6 : 1.7, sol.PeakCurve.getPoint(1).YValue);
				Axis.Near(akm ? 1.8 : 0.85, sol.PeakCurve.getPoint(4).YValue);
				// The rated speed is converted from rpm to rad/s: for AKM-M1, 6000 × π / 30 ≈
				// 628.3.
				Axis.Near((akm ? 6000 : 5000) * Math.PI / 30, sol.PeakCurve.getPoint(4).XValue);
				Axis.Near(akm ? 1.2 : 0.6, sol.ContinuousCurve.getPoint(1).YValue);
				// MMC-SD-2.4-230 has no external shunt.
				Assert.Null(sol.AmplifierData.getm_arrExternalShunts());
			}
		}

		[Fact]
		public void NoFilter_FetchesEveryCombination()
		{
			SystemSizingSelector s = Db.Sizing(Db.Prefs("-999", "-999", "-999", "No"));
			Assert.Equal(new[] {
				"AKM-M1/DSA-06/115", "AKM-M1/DSA-06/230", "AKM-M1/MMC-SD-2.4-230/115/230", "AKM-M2/MMC-SD-1.3-460/400",
				"AKM-M2/MMC-SD-1.3-460/460", "DDR-M1/MMC-SD-1.3-460/400/460", "YSM-M1/DSA-06/115", "YSM-M1/MMC-SD-2.4-230/230" }, Db.Fetched(s));
			// DSA-06 has the external shunts ERH-26 and ERH-44.
			for (int i = 0; i < s.TotalSolutionCount; i++)
				if (s.getSolution(i).getStringValue("DRIVEMODEL") == "DSA-06")
					Assert.Equal(new[] { 1, 2 }, Array.ConvertAll(((SystemSizingSolution)s.getSolution(i)).AmplifierData.getm_arrExternalShunts(), x => x.getm_intShuntId()));
		}

		[Fact]
		public void VoltageAloneWithBrake_TakesTheCombinedRatingAndDropsMotorsWithoutBrake()
		{
			// 460 V (id 6) also takes 400/460 (id 5): combinations 4 and 6; DDR-M1 has no brake version.
			SystemSizingSelector s = Db.Sizing(Db.Prefs("-999", "-999", "6", "Yes"));
			// Only combination 4 is left, because the brake filter drops combination 6 with its
			// DDR-M1 motor.
			Assert.Equal(new[] { "AKM-M2/MMC-SD-1.3-460/460" }, Db.Fetched(s));
		}
	}

	public class QuickSearchTests
	{
		[Fact]
		public void FamiliesAndVoltage_FetchTheMatchingCombinations()
		{
			// AKM or YSM motors, DSA drives, 115 V (id 1 with 115/230): combinations 1 and 7 (3 is on an MMC-SD drive).
			QSSelector s = Db.QuickSearch(Db.Criteria("1$7", "1", "-999", "-999", "1"));
			// QSSelector results go through the same Fetched helper as the sizing results.
			Assert.Equal(new[] { "AKM-M1/DSA-06/115", "YSM-M1/DSA-06/115" }, Db.Fetched(s));
		}

		[Fact]
		public void ModelsAndVoltage_FetchTheirCombination_NoCriteriaFetchesAll()
		{
			// Motor AKM-M2 (id 2), drive "1$2" (DSA-06's two rows) or 4, at 400 V (id 4 with 400/460): combination 5.
			QSSelector s = Db.QuickSearch(Db.Criteria("-999", "-999", "2", "1$2$4", "4"));
			Assert.Equal(new[] { "AKM-M2/MMC-SD-1.3-460/400" }, Db.Fetched(s));
			// With every criterion at "-999", quick search returns all 8 combinations, the same as
			// sizing without filters.
			Assert.Equal(8, Db.QuickSearch(Db.Criteria("-999", "-999", "-999", "-999", "-999")).TotalSolutionCount);
		}

		[Fact]
		public void EmptyResult_QuickSearchShowsNone_SizingStops_FeedbackShowsNA()
		{
			// No motor of family 5 (LSM) is in the seed.
			Assert.Equal(0, Db.QuickSearch(Db.Criteria("5", "-999", "-999", "-999", "-999")).TotalSolutionCount);
			// On the same empty result, quick search returns zero solutions, but sizing throws.
			SizingException e = Assert.Throws<SizingException>(() => Db.Sizing(Db.Prefs("5", "-999", "-999", "No")));
			Assert.Contains("There is no Motor Drive Combination available.", e.Message);
			// An unknown part number (its quote doubled in the SQL) finds no encoder.
			Feedback f = new Feedback();
			// The part number sits between the MotorPartSTART and MotorPartEND markers; its
			// apostrophe exercises the quoting in the lookup SQL.
			f.setPageData("MotorPartSTARTO'Brien-1MotorPartEND");
			f.GetFeedbackData();
			// All three feedback types are still listed for an unknown part, each with encoder 0,
			// which the page shows as NA.
			Assert.Equal(3, f.GetFeedbackCount());
			Assert.Equal(new[] { 0, 0, 0 }, new[] { f.Encoder[1], f.Encoder[2], f.Encoder[3] });
		}
	}

	public class PageDataTests
	{
		/// <summary>
		/// Appended after the saved criteria, so the page also receives a unit selection (unit
		/// system 1).
		/// </summary>
		internal const string IniUnits = "CmpSizeUnitsSelection=DATA0='sellaro.units.UnitSelection<>UNITSYSTEM=1~CUSTOM~0~0~0~true'#$@#!!#";

		[Fact]
		public void QuickSearchPage_WritesTheComboListsAndTheCriteria()
		{
			SizingStringFactory f = new SizingStringFactory("", "");
			f.savePreferences(1, Db.Criteria("1$7", "2", "-999", "3", "6"));
			string dir = Path.Combine(Path.GetTempPath(), "nordaza-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(Path.Combine(dir, "SystemSizing", "js"));
			SearchPage page = new SearchPage();
			// The previous PresentationPath is restored in finally, so the page is not left
			// pointing at the folder that is deleted there.
			string previous = page.PresentationPath;
			try
			{
				page.PresentationPath = dir;
				page.initializePage();
				page.setPageData(f.CurrentString + IniUnits);
				page.generateHTML();
				string js = File.ReadAllText(Path.Combine(dir, "SystemSizing", "js", "QuickSearchPage.js"));
				Assert.Contains("new Option('MMC-SD Family of Servo Drives', '2', false, false);", js);
				// Line voltages without the combined ratings, then ALL.
				Assert.Contains("new Option('400', '4', false, false);", js);
				Assert.DoesNotContain("400/460", js);
				// The "\r\n" pins ALL as the last voltage option, written just before the list is
				// put into the LineVoltage combo.
				Assert.Contains("new Option('ALL', '-999', false, false);\r\n document.forms[0].LineVoltage.options", js);
				// The motor families of the criteria are ticked.
				Assert.Contains("document.forms[0].AKM.checked = true;", js);
				Assert.Contains("document.forms[0].YSM.checked = true;", js);
				Assert.Contains("document.forms[0].DDR.checked = false;", js);
				Assert.Contains("new Option('YSM-M1', '4', false, false);", js);
				Assert.Contains(" arr_FullMotorModel[4] = arrOption_Motor;", js);
				// DSA-06's two rows merge into one option.
				Assert.Contains("new Option('DSA-06', '1$2', false, false);", js);
				Assert.Contains("new Option('MMC-SD-2.4-230', '3', false, false);\r\n arr_FullAmpModel[1] = arrOption_Amp;", js);
				Assert.Contains("new Option('ALL', '-999', false, false);\r\n arr_FullAmpModel[3] = arrOption_Amp;", js);
				// The combos are set from the criteria saved above: drive family 2, drive model 3
				// and voltage 6.
				Assert.Contains("setComboByVal( document.forms[0].AmplifierFamily, '2');", js);
				Assert.Contains("setComboByVal( document.forms[0].AmpPartNo, '3');", js);
				Assert.Contains("setComboByVal( document.forms[0].LineVoltage, '6');", js);
			}
			finally
			{
				page.PresentationPath = previous;
				Directory.Delete(dir, true);
			}
		}

		[Fact]
		public void Feedback_LooksUpTheMotorsEncoders()
		{
			// Jet compares part numbers without case.
			Feedback f = new Feedback();
			f.setPageData("MotorPartSTARTakm-m2MotorPartEND");
			f.GetFeedbackData();
			Assert.Equal(new[] { "Resolver", "Sine Encoder", "Incremental Encoder" }, new[] { f.strEncoderName[1], f.strEncoderName[2], f.strEncoderName[3] });
			// AKM-M2 has a resolver and a sine encoder; no incremental encoder (NA).
			Assert.Equal(new[] { 65536, 1048576, 0 }, new[] { f.Encoder[1], f.Encoder[2], f.Encoder[3] });
			Axis.Near(0.25, f.EncoderDerateWithBrake[2]);
			Axis.Near(0.15, f.EncoderDerateWithoutBrake[2]);
		}
	}

	// A database the statements do not fit (an older file without a table or view): the code's OleDbException handlers.
	public class RejectedStatementTests
	{
		[Fact]
		public void QuickSearch_MissingCurveView_SurfacesAsDataException()
		{
			Db.WithDatabase("DROP VIEW solutionTSCurve;", () =>
			{
				DataException e = Assert.Throws<DataException>(() => Db.QuickSearch(Db.Criteria("-999", "-999", "-999", "-999", "-999")));
				Assert.IsType<OleDbException>(e.InnerException);
				Assert.Contains("solutionTSCurve", e.InnerException.Message);
			});
		}

		[Fact]
		public void QuickSearchPage_MissingVoltageTable_WritesTheErrorIntoTheScript()
		{
			SizingStringFactory f = new SizingStringFactory("", "");
			f.savePreferences(1, Db.Criteria("1", "1", "-999", "-999", "1"));
			Db.WithDatabase("DROP TABLE Pl_Voltage;", () =>
			{
				// The temporary database folder also serves as the presentation path, and
				// WithDatabase deletes it afterwards.
				string dir = (string)AppDomain.CurrentDomain.GetData("DataDirectory");
				Directory.CreateDirectory(Path.Combine(dir, "SystemSizing", "js"));
				SearchPage page = new SearchPage();
				string previous = page.PresentationPath;
				try
				{
					page.PresentationPath = dir;
					page.initializePage();
					page.setPageData(f.CurrentString + PageDataTests.IniUnits);
					page.generateHTML();
					string js = File.ReadAllText(Path.Combine(dir, "SystemSizing", "js", "QuickSearchPage.js"));
					// The drive families are written before the voltage query fails, so the script
					// keeps them.
					Assert.Contains("new Option('Centurion DSA/DSM Family of Servo Drives', '1', false, false);", js);
					// The failure is written into the script under the exception's type name, and
					// no voltage combo code follows it.
					Assert.Contains("sellaro.exception.DataException", js);
					Assert.DoesNotContain("LineVoltage", js);
				}
				finally { page.PresentationPath = previous; }
			});
		}
	}
}
