/*
 * Holds one sizing result for a motor and drive pairing. It combines named parameters, kept in an
 * inherited keyed table, with required and available torque curves and operating points. The
 * constructor registers every parameter with its type, default value and unit. The getters read
 * those parameters back, and getSIValue converts a stored value to SI units. Derived figures such
 * as power and horsepower are not stored; each read computes them from the peak and continuous
 * points. compareTo orders two solutions by one chosen field, so a caller can sort a result list
 * by motor, drive, voltage, torque, speed, inertia ratio or runtime rank.
 */
using System;
using sellaro.exception;
using sellaro.sizing;
using sellaro.units;
using quavavia.shunt;

namespace quavavia
{
	public class SystemSizingSolution : MotorSolution
	{
		/// <summary>
		/// Status codes for SelectedStatus. The SORT_BY_* values below are the selectors that
		/// compareTo accepts, and any other selector makes compareTo return 0.
		/// </summary>
		public const int SOLUTION_PASS = (int) 1;
		public const int SOLUTION_FAIL = (int) 2;
		public const int SORT_BY_DEFAULT = (int) 0;
		public const int SORT_BY_MOTOR = (int) 1;
		public const int SORT_BY_DRIVE = (int) 2;
		public const int SORT_BY_VOLTAGE = (int) 3;
		public const int SORT_BY_PEAK_TORQUE_AVAIL = (int) 4;
		public const int SORT_BY_PEAK_TORQUE_REQD = (int) 5;
		public const int SORT_BY_CONT_TORQUE_AVAIL = (int) 6;
		public const int SORT_BY_CONT_TORQUE_REQD = (int) 7;
		public const int SORT_BY_MAXSPEED = (int) 8;
		public const int SORT_BY_INERTIA_RATIO = (int) 9;
		/// <summary>
		/// Parameter keys shared by initializeParameters, the getters and compareTo. Passing a key
		/// that was never registered makes getParameter and getSIValue throw CollectionException.
		/// </summary>
		public const string MOTOR_VOLTAGERATING = "MOTOR_VOLTAGERATING";
		public const string AMPLIFIER_FAMILY_ID = "AMPLIFIER_FAMILY_ID";
		public const string DERATING_FACTOR_BRAKE = "DERATING_FACTOR_BRAKE";
		public const string ROTARY_INDEXER_PN = "ROTARY_INDEXER_PN";
		
		private AmplifierData m_objAmplifierData;
		
		/// <summary>
		/// The curve and point properties are plain get/set pairs over the fields at the end of the
		/// class. A setter may replace the initial object with null, and then any property that
		/// reads that object throws NullReferenceException.
		/// </summary>
		public virtual SystemSizingCurve PeakCurve {
			set {
				this.objPeakCurve = value;
			}
			get {
				return this.objPeakCurve;
			}
		}
		
		public virtual SystemSizingCurve ContinuousCurve {
			set {
				this.objContCurve = value;
			}
			get {
				return this.objContCurve;
			}
		}
		
		public override CurveCollection ContinuousCurveCollection {
			set {
				this.m_objContCurveCollection = value;
			}
			get {
				return this.m_objContCurveCollection;
			}
		}
		
		public override CurveCollection PeakCurveCollection {
			set {
				this.m_objPeakCurveCollection = value;
			}
			get {
				return this.m_objPeakCurveCollection;
			}
		}
		
		public override Point ContinuousPoint {
			set {
				this.objContPoint = value;
			}
			get {
				return this.objContPoint;
			}
		}
		
		public override Point PeakPoint {
			set {
				this.objPeakPoint = value;
			}
			get {
				return this.objPeakPoint;
			}
		}
		
		public virtual AmplifierData AmplifierData {
			set {
				this.m_objAmplifierData = value;
			}
			get {
				return this.m_objAmplifierData;
			}
		}
		
		public virtual Point AvailablePeakPoint {
			set {
				this.objAvailablePeakPoint = value;
			}
			get {
				return this.objAvailablePeakPoint;
			}
		}
		
		public virtual Point AvailableContinuousPoint {
			set {
				this.objAvailableContinuousPoint = value;
			}
			get {
				return this.objAvailableContinuousPoint;
			}
		}
		
		/// <summary>
		/// MotorPN, DrivePN and SystemVoltage read the string form of stored parameters. The two
		/// model parameters are registered with "Not Available" as their default string.
		/// </summary>
		public override string MotorPN {
			get {
				return getStringValue("MOTORMODEL");
			}
		}
		
		public override string DrivePN {
			get {
				return getStringValue("DRIVEMODEL");
			}
		}
		
		public virtual string SystemVoltage {
			get {
				return getStringValue("SYS_VOLTAGE");
			}
		}
		
		public override float InertiaRatio {
			set {
				this.fltInertiaRatio = value;
			}
			get {
				return this.fltInertiaRatio;
			}
		}
		
		public override int SelectedStatus {
			set {
				this.m_intStatus = value;
			}
			get {
				return this.m_intStatus;
			}
		}
		
		public override string ParameterFailed {
			set {
				this.m_strParamFailed = value;
			}
			get {
				return this.m_strParamFailed;
			}
		}
		
		public override int RuntimeRank {
			set {
				this.m_intRank = value;
			}
			get {
				return this.m_intRank;
			}
		}
		
		public virtual float SystemRank {
			get {
				return getFloatValue("SYSTEM_RANK");
			}
		}
		
		/// <summary>
		/// Reads the continuous point's Y value on every call, so it follows any later change to
		/// ContinuousPoint.
		/// </summary>
		public virtual float RMSTorque {
			get {
				return this.objContPoint.YValue;
			}
		}
		
		/// <summary>
		/// Converted to SI by getSIValue. The key is registered in initializeParameters, so this
		/// lookup does not hit the CollectionException path.
		/// </summary>
		public virtual float DeratingFactor {
			get {
				return getSIValue(SystemSizingSolution.DERATING_FACTOR_BRAKE);
			}
		}
		
		public virtual float MinimumPeakTorque {
			get {
				return this.objPeakPoint.YValue;
			}
		}
		
		/// <summary>
		/// Divides SystemPowerW by 746, the number of watts in one horsepower. For example,
		/// RMSTorque 2 and MaxSpeed 373 give 746 and so 1.0.
		/// </summary>
		public virtual float ContinuousHP {
			get {
				float tempContinuousHP = this.SystemPowerW / 746f;
				return tempContinuousHP;
			}
		}
		
		/// <summary>
		/// Multiplies values taken from two different points: torque from the continuous point's Y
		/// and speed from the peak point's X. The product is in watts only if both values are
		/// already in SI units.
		/// </summary>
		public virtual float SystemPowerW {
			get {
				float tempSystemPower = this.RMSTorque * this.MaxSpeed;
				return tempSystemPower;
			}
		}
		
		/// <summary>
		/// Reads the peak point's X value. The SORT_BY_MAXSPEED case in compareTo does not use this
		/// property; it compares the RATED_SPEED parameter instead.
		/// </summary>
		public virtual float MaxSpeed {
			get {
				return this.objPeakPoint.XValue;
			}
		}
		
		public override bool SelectedID {
			set {
				this.m_bID = value;
			}
			get {
				return this.m_bID;
			}
		}
		
		public virtual float InertiaDiff {
			set {
				this.m_fltDiff = value;
			}
			get {
				return this.m_fltDiff;
			}
		}
		
		/// <summary>
		/// Always null, whereas MotorPN and DrivePN read registered parameters. Callers need a null
		/// check before using this value.
		/// </summary>
		public override string GearPN {
			get {
				return null;
			}
		}
		
		public virtual string RotaryIndexerPN {
			get {
				return getStringValue(SystemSizingSolution.ROTARY_INDEXER_PN);
			}
		}
		
		/// <summary>
		/// The internal fields can be written directly from elsewhere in the assembly, which
		/// bypasses the property setters.
		/// </summary>
		internal float fltInertiaRatio;
		/// <summary>
		/// Starts at 3, which matches neither SOLUTION_PASS nor SOLUTION_FAIL, so a new solution
		/// reads as neither until a status is set.
		/// </summary>
		internal int m_intStatus = (int) 3;
		internal float m_fltDiff;
		
		/// <summary>
		/// Starts empty rather than null, so callers can compare or concatenate it without a null
		/// check.
		/// </summary>
		internal string m_strParamFailed = "";
		
		private int m_intRank;
		/// <summary>
		/// Every curve, collection and point starts as a new object. This lets RMSTorque, MaxSpeed,
		/// SystemPowerW and compareTo read them before any setter runs, without a
		/// NullReferenceException.
		/// </summary>
		private SystemSizingCurve objContCurve = new SystemSizingCurve();
		private SystemSizingCurve objPeakCurve = new SystemSizingCurve();
		private CurveCollection m_objContCurveCollection = new CurveCollection();
		private CurveCollection m_objPeakCurveCollection = new CurveCollection();
		private Point objContPoint = new Point();
		private Point objPeakPoint = new Point();
		private Point objAvailablePeakPoint = new Point();
		private Point objAvailableContinuousPoint = new Point();
		
		/// <summary>
		/// Registers the full parameter set at construction, so every key constant is resolvable as
		/// soon as the object exists.
		/// </summary>
		public SystemSizingSolution() : base()
		{
			initializeParameters();
		}
		
		/// <summary>
		/// Looks the key up in the inherited m_objHash. A null result becomes a CollectionException
		/// that names the key, so this method never returns null.
		/// </summary>
		public virtual Parameter getParameter(string index)
		{
			Parameter tempObject = null;
			
			tempObject = (Parameter) this.m_objHash[index];
			
			if (tempObject == null)
				throw new CollectionException("Invalid index value - " + index + "! Please use constants as provided in the component class only");
			return tempObject;
		}
		
		/// <summary>
		/// Uses the same lookup as getParameter, then converts the stored FloatValue from its own
		/// unit (UnitEntityID, UnitID) to SI with a new UnitConverter. Unlike getParameter, the
		/// error message here does not include the key.
		/// </summary>
		public override float getSIValue(string index)
		{
			Parameter tempObject = null;
			UnitConverter tempUC = new UnitConverter();
			float tempValue = 0.0f;
			
			tempObject = (Parameter) this.m_objHash[index];
			
			if (tempObject == null)
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			else
				tempValue = tempUC.ConvertToSI(tempObject.FloatValue, tempObject.UnitEntityID, tempObject.UnitID);
			return tempValue;
		}
		
		/// <summary>
		/// Returns a negative, zero or positive value that orders this solution against objSolution
		/// by the field SortByField selects. For float fields the result is the sign of the
		/// difference, always -1, 0 or 1. An unknown selector leaves the result at 0, so all
		/// solutions compare equal under it. A null objSolution throws NullReferenceException for
		/// every listed selector.
		/// </summary>
		public virtual int compareTo(SystemSizingSolution objSolution, int SortByField)
		{
			int ifReturn = 0;
			float fltValue = 0.0f;
			
			switch (SortByField)
			{
				
				case SORT_BY_MOTOR:  //Sort by Motor PN
					// The ordinal comparison is case-sensitive and works by character code, so "a"
					// sorts after "Z".
					ifReturn = System.String.CompareOrdinal(this.MotorPN, objSolution.MotorPN);
					break;

				// Drive names are first compared ordinally. If they differ but the amplifier
				// family IDs match, the leading text is compared case-insensitively. When that
				// text matches, the first number decides. For example, "X2.5" and "X10" compare
				// ordinally as X10 first, but numerically 2.5 < 10 puts X2.5 first. If the
				// prefixes differ, their upper-case ordinal order decides. If the family IDs
				// differ, the family ID order decides.
				case SORT_BY_DRIVE:  //Sort by Drive PN
					ifReturn = System.String.CompareOrdinal(this.DrivePN, objSolution.DrivePN);
					// Identical drive strings return 0 at once; the family and numeric tests run
					// only when the names differ.
					if (ifReturn != 0)
					{
						// The family IDs are read as floats and compared with exact equality.
						float Container1 = getFloatValue(SystemSizingSolution.AMPLIFIER_FAMILY_ID);
						float Container2 = objSolution.getFloatValue(SystemSizingSolution.AMPLIFIER_FAMILY_ID);

						if (Container1 == Container2)
						{
							string tempSrt1 = "";
							string tempSrt2 = "";
							float tempFloat1 = 0;
							float tempFloat2 = 0;
							// Splits this drive name into the text before its first digit and the
							// first run of digits and dots. For example, "AB12.5-C" gives prefix
							// "AB" and number 12.5. A name with no digit keeps the whole name as
							// its prefix and 0 as its number.
							char[] safeArray = this.DrivePN.ToCharArray();
							for (int index = 0; index < safeArray.Length; index++)
							{
								if (char.IsDigit(safeArray[index]))
								{
									string strDigit = "";
									do 
									{
										strDigit += safeArray[index];
										index++;
									}
									while (index < safeArray.Length && (char.IsDigit(safeArray[index]) || safeArray[index] == '.'));
									
									tempFloat1 = float.Parse(strDigit, System.Globalization.CultureInfo.InvariantCulture);
									// The break ignores everything after the first number. So
									// "AB12-7" and "AB12-9" get the same prefix and number, and
									// this case returns 0 for them.
									break;
								}
								else
									tempSrt1 += safeArray[index];
							}
							// Applies the same split to the other solution's drive name.
							safeArray = objSolution.DrivePN.ToCharArray();
							for (int index = 0; index < safeArray.Length; index++)
							{
								if (char.IsDigit(safeArray[index]))
								{
									string strDigit = "";
									do 
									{
										strDigit += safeArray[index];
										index++;
									}
									while (index < safeArray.Length && (char.IsDigit(safeArray[index]) || safeArray[index] == '.'));
									tempFloat2 = float.Parse(strDigit, System.Globalization.CultureInfo.InvariantCulture);
									break;
								}
								else
									tempSrt2 += safeArray[index];
							}

							// Both prefixes are upper-cased before the ordinal test, so "ab" and
							// "AB" count as the same prefix and the number decides.
							int prefixCompare = System.String.CompareOrdinal(tempSrt1.ToUpper(), tempSrt2.ToUpper());
							if (prefixCompare != 0)
								ifReturn = prefixCompare;
							else
							{
								fltValue = tempFloat1 - tempFloat2;

								// Reduces the difference to its sign. A NaN difference fails both
								// tests and gives 0.
								ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
							}
						}
						else
							ifReturn = (Container1 < Container2) ? -1 : 1;
					}					
					break;

				case SORT_BY_VOLTAGE:  //Sort By System Voltage
					// Compares the voltage as text, so "1000" sorts before "230" because '1'
					// precedes '2'.
					ifReturn = System.String.CompareOrdinal(this.SystemVoltage, objSolution.SystemVoltage);
					break;

				case SORT_BY_PEAK_TORQUE_AVAIL:  //Sort By Available Peak Torque
					// The four torque cases compare the Y values of the available points or the
					// required points (PeakPoint, ContinuousPoint). There is no tolerance, so a
					// difference of 0.0001 still gives 1.
					fltValue = this.AvailablePeakPoint.YValue - objSolution.AvailablePeakPoint.YValue;
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;

				case SORT_BY_PEAK_TORQUE_REQD:  //Sort By Required Peak Torque
					fltValue = this.PeakPoint.YValue - objSolution.PeakPoint.YValue;
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;

				case SORT_BY_CONT_TORQUE_AVAIL:  //Sort By Available Continuous Torque
					fltValue = this.AvailableContinuousPoint.YValue - objSolution.AvailableContinuousPoint.YValue;
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;

				case SORT_BY_CONT_TORQUE_REQD:  //Sort By Required Continuous Torque
					fltValue = this.ContinuousPoint.YValue - objSolution.ContinuousPoint.YValue;
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;

				case SORT_BY_MAXSPEED: 
					// getSIValue converts both rated speeds to SI first, so values stored in
					// different units compare on one scale.
					fltValue = getSIValue("RATED_SPEED") - objSolution.getSIValue("RATED_SPEED");
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;

				case SORT_BY_INERTIA_RATIO: 
					fltValue = this.InertiaRatio - objSolution.InertiaRatio;
					ifReturn = (int) ((fltValue > (float) 0) ? 1 : ((fltValue < (float) 0)?- 1:0));
					break;
				
				case SORT_BY_DEFAULT: 
					// Returns the raw rank difference, not its sign. For example, ranks 7 and 3
					// give 4, so callers should test only the sign.
					ifReturn = this.RuntimeRank - objSolution.RuntimeRank;
					break;
				
			}
			
			return ifReturn;
		}
		
		/// <summary>
		/// Builds each parameter from its key, value type, default string, default number and the
		/// default unit for its quantity kind, then registers it. Most float parameters are created
		/// with -1 as their number. DERATING_FACTOR_BRAKE and AMPLIFIER_FAMILY_ID start at 0.
		/// </summary>
		protected override void initializeParameters()
		{
			//steps to follow while adding a parameter
			//1. create parameter object with name,type,defalut value,default unit
			//2. add the created parameter object
			
			Parameter objMOTORMODELParamObject = new Parameter("MOTORMODEL", Parameter.StringType, "Not Available", (float)0.0, UnitSelection.getDefaultUnitID(Parameter.NONE), Parameter.NONE, false);
			Parameter objDRIVEMODELParamObject = new Parameter("DRIVEMODEL", Parameter.StringType, "Not Available", (float)0.0, UnitSelection.getDefaultUnitID(Parameter.NONE), Parameter.NONE, false);
			Parameter objDRIVE_C_CURRENTParamObject = new Parameter("DRIVE_C_CURRENT", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.CURRENT), Parameter.CURRENT, false);
			Parameter objDRIVE_P_CURRENTParamObject = new Parameter("DRIVE_P_CURRENT", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.CURRENT), Parameter.CURRENT, false);
			Parameter objMAXSPEEDParamObject = new Parameter("MAXSPEED", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.MECH_SPEED), Parameter.MECH_SPEED, false);
			Parameter objMOTOR_INERTIAParamObject = new Parameter("MOTOR_INERTIA", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.MI), Parameter.MI, false);
			Parameter objMOTOR_INERTIA_BRAKEParamObject = new Parameter("MOTOR_INERTIA_BRAKE", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.MI), Parameter.MI, false);
			Parameter objSYS_VOLTAGEParamObject = new Parameter("SYS_VOLTAGE", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.VOLTAGE), Parameter.VOLTAGE, false);
			
			Parameter objCONTINUOUS_TORQUEParamObject = new Parameter("CONTINUOUS_TORQUE", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.TORQUE), Parameter.TORQUE, false);
			Parameter objPEAK_TORQUEParamObject = new Parameter("PEAK_TORQUE", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.TORQUE), Parameter.TORQUE, false);
			Parameter objRATED_SPEEDParamObject = new Parameter("RATED_SPEED", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.MECH_SPEED), Parameter.MECH_SPEED, false);
			Parameter objRATED_TORQUEParamObject = new Parameter("RATED_TORQUE", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.TORQUE), Parameter.TORQUE, false);
			Parameter objSYSTEM_RANKParamObject = new Parameter("SYSTEM_RANK", Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.NONE), Parameter.NONE, false);
			
			Parameter objMOTOR_VOLTAGERATINGParamObject = new Parameter(SystemSizingSolution.MOTOR_VOLTAGERATING, Parameter.FloatType, "", - (float)1, UnitSelection.getDefaultUnitID(Parameter.VOLTAGE), Parameter.VOLTAGE, false);
			Parameter objAMPLIFIER_FAMILY_IDParamObject = new Parameter(SystemSizingSolution.AMPLIFIER_FAMILY_ID, 3, "", (float)0.0, UnitSelection.getDefaultUnitID(Parameter.NONE), Parameter.NONE, false);
			Parameter objDERATING_FACTOR_BRAKEParamObject = new Parameter(SystemSizingSolution.DERATING_FACTOR_BRAKE, Parameter.FloatType, "", (float)0.0, UnitSelection.getDefaultUnitID(Parameter.TORQUE), Parameter.TORQUE, false);
			Parameter objROTARY_INDEXER_PNParamObject = new Parameter(SystemSizingSolution.ROTARY_INDEXER_PN, Parameter.StringType, "Not Available", 0.0f, UnitSelection.getDefaultUnitID((int)Parameter.NONE), (int)Parameter.NONE, false);			
			// Each key registered here is the exact string the getters and compareTo pass to their
			// lookups. Changing a key in only one place makes getParameter and getSIValue throw
			// CollectionException.
			setParameter("MOTORMODEL", objMOTORMODELParamObject);
			setParameter("DRIVEMODEL", objDRIVEMODELParamObject);
			setParameter("DRIVE_C_CURRENT", objDRIVE_C_CURRENTParamObject);
			setParameter("DRIVE_P_CURRENT", objDRIVE_P_CURRENTParamObject);
			setParameter("MAXSPEED", objMAXSPEEDParamObject);
			setParameter("MOTOR_INERTIA", objMOTOR_INERTIAParamObject);
			setParameter("MOTOR_INERTIA_BRAKE", objMOTOR_INERTIA_BRAKEParamObject);
			setParameter("SYS_VOLTAGE", objSYS_VOLTAGEParamObject);
			setParameter("CONTINUOUS_TORQUE", objCONTINUOUS_TORQUEParamObject);
			setParameter("PEAK_TORQUE", objPEAK_TORQUEParamObject);
			setParameter("RATED_SPEED", objRATED_SPEEDParamObject);
			setParameter("RATED_TORQUE", objRATED_TORQUEParamObject);
			setParameter("SYSTEM_RANK", objSYSTEM_RANKParamObject);
			setParameter(SystemSizingSolution.MOTOR_VOLTAGERATING, objMOTOR_VOLTAGERATINGParamObject);
			setParameter(SystemSizingSolution.AMPLIFIER_FAMILY_ID, objAMPLIFIER_FAMILY_IDParamObject);
			setParameter(SystemSizingSolution.DERATING_FACTOR_BRAKE, objDERATING_FACTOR_BRAKEParamObject);
			setParameter(SystemSizingSolution.ROTARY_INDEXER_PN, objROTARY_INDEXER_PNParamObject);
			
			// Clearing these references affects only the local variables, not what setParameter
			// registered.
			objMOTORMODELParamObject = null;
			objDRIVEMODELParamObject = null;
			objDRIVE_C_CURRENTParamObject = null;
			objDRIVE_P_CURRENTParamObject = null;
			objMAXSPEEDParamObject = null;
			objMOTOR_INERTIAParamObject = null;
			objMOTOR_INERTIA_BRAKEParamObject = null;
			objSYS_VOLTAGEParamObject = null;
			objCONTINUOUS_TORQUEParamObject = null;
			objPEAK_TORQUEParamObject = null;
			objRATED_SPEEDParamObject = null;
			objRATED_TORQUEParamObject = null;
			objSYSTEM_RANKParamObject = null;
			objMOTOR_VOLTAGERATINGParamObject = null;
			objAMPLIFIER_FAMILY_IDParamObject = null;
			objDERATING_FACTOR_BRAKEParamObject = null;
			objROTARY_INDEXER_PNParamObject = null;
		}
	}
}
