/*
 * Finds motor-drive combinations that match a set of search criteria and marks which of them meet
 * torque, speed and inertia limits. ComputeSolutions clears earlier results and loads shunt
 * combinations. It then calls fetchAllSolutions, which builds one WHERE clause from the criteria,
 * reads a row per combination plus its torque-speed curve points, and appends a solution per row
 * to the inherited list. doOptimumValidation walks that list, records available peak and
 * continuous points, tests each requirement against its tolerance, maps selected solutions to list
 * indices and sorts. The criteria must be set through SearchCriteria before ComputeSolutions runs.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Globalization;
using sellaro.sizing;
using sellaro.exception;
using sellaro.units;
using quavavia.shunt;

namespace quavavia.quicksearch
{	
	public class QSSelector : SystemSizingSelector
	{
		public QSSelector()
		{
		}
		#region Variables
		/// <summary>
		/// Read by fetchAllSolutions, doOptimumValidation and hasBrake; it stays null until the
		/// SearchCriteria setter runs.
		/// </summary>
		SearchCriteria m_objSearchCriteria = null;
		#endregion
		#region Methods

		public virtual SearchCriteria SearchCriteria
		{
			set
			{
				m_objSearchCriteria = value;
			}
		}

		/// <summary>
		/// Runs the steps in a fixed order: fetching must finish before validation, because
		/// validation only walks the list that fetching filled.
		/// </summary>
		public override int ComputeSolutions()
		{
			if(!IsResourceInitialized)
				throw new SizingException("Please call initializeResources() before calling computeSolutions()");
			
			// Both collections are cleared so a repeated call starts empty. Without this,
			// validation would append index mappings for rows from an earlier search.
			m_vecSolutionList.Clear();
			m_HashValidSolutionIndexMapping.Clear();
			//Preprocessing of shunt combinations
			loadAmplifierShuntCombinations();

			fetchAllSolutions();
			
			doOptimumValidation();
			
			return TotalSolutionCount;
		}

		
		private void fetchAllSolutions()
		{
			//Initializing
			int intAmplifierMotorCombID = 0;
			string strMotor = null, strDriveFamily = null, strSupplyVoltage = null, strMotorModel = null, strAmpModel = null;
			// Stays empty when all five criteria hold -999, so both queries then run with no WHERE
			// clause at all.
			string strClause = "";
			
			// These unit IDs are passed with the values stored on each solution below.
			int SI_INERTIA_UNIT = 8;
			int RPM_UNIT = 4;
			int VOLT_UNIT = 1;
			int NM_UNIT = 3;
			
			OleDbDataReader objddrMDCombo = null, objddrTSCurve = null;

			//Constructing WHERE clause for query
			strMotor = m_objSearchCriteria.getStringValue("MOTOR_FAMILY");
			strDriveFamily = m_objSearchCriteria.getStringValue("AMP_FAMILY");
			strSupplyVoltage = m_objSearchCriteria.getStringValue("VOLTAGE");
			strMotorModel = m_objSearchCriteria.getStringValue("MOTOR_MODEL");
			strAmpModel = m_objSearchCriteria.getStringValue("AMP_MODEL");

			if(!(strMotor.Equals("-999") && strDriveFamily.Equals("-999") 
				&& strMotorModel.Equals("-999") && strAmpModel.Equals("-999") && strSupplyVoltage.Equals("-999")))
			{
				strClause = " WHERE ";
				if(!strMotor.Equals("-999"))
				{
					strClause += getMotorFilterClause(strMotor);
				}
				if(!strDriveFamily.Equals("-999"))
				{
					// Each later filter adds " AND " only when some earlier filter was set. For
					// example, AMP_FAMILY=5 and VOLTAGE=3 alone give " WHERE
					// Pl_AmplifierFamily.AmplifierFamilyID=5 AND  ((TorqueSpeedData.VoltageID=3)
					// OR (TorqueSpeedData.VoltageID=2)) ".
					strClause += ((strMotor.Equals("-999"))?"":" AND ") + " Pl_AmplifierFamily.AmplifierFamilyID=" + toSqlNumber(strDriveFamily);
				}
				if(!strMotorModel.Equals("-999"))
				{
					strClause += ((strMotor.Equals("-999") && strDriveFamily.Equals("-999"))?"":" AND ")
						+ " MotorData.MotorID=" + toSqlNumber(strMotorModel);
				}
				if(!strAmpModel.Equals("-999"))
				{
					strClause += ((strMotor.Equals("-999") && strDriveFamily.Equals("-999")
						&& strMotorModel.Equals("-999"))?"":" AND ");
					strClause += getAmpModelFilterClause(strAmpModel);
				}
				if(!strSupplyVoltage.Equals("-999"))
				{
					strClause += ((strMotor.Equals("-999") && strDriveFamily.Equals("-999")
						&& strMotorModel.Equals("-999") && strAmpModel.Equals("-999"))?"":" AND ");

					// A voltage of 1 or 3 also matches VoltageID 2, and 4 or 6 also matches 5. Any
					// other value is passed through toSqlNumber, so a non-integer becomes NULL.
					if ((strSupplyVoltage.Equals("1"))||(strSupplyVoltage.Equals("3")))
						strClause += " ((TorqueSpeedData.VoltageID=" + strSupplyVoltage + ") OR (TorqueSpeedData.VoltageID=2)) ";
					else if ((strSupplyVoltage.Equals("4"))||(strSupplyVoltage.Equals("6")))
						strClause += " ((TorqueSpeedData.VoltageID=" + strSupplyVoltage + ") OR (TorqueSpeedData.VoltageID=5)) ";
					else
						strClause += " TorqueSpeedData.VoltageID=" + toSqlNumber(strSupplyVoltage);

				}
			}//end MOTOR != '-999' && AMPLIFIER_FAMILY!= '-999' && MOTOR_MODEL!= '-999' && AMP_MODEL!= '-999' && SYS_VOLTAGE != '-999'

			//Query Fetch All Solutions
			String strMDQuery = "SELECT  MotorModel, AmplifierModel, AMPLIFIERMOTORCOMBID, [Rotor Inertia], [Rotor Inertia With Break], [Maximum Speed], Text,"
				+ " ContStallTorque, PeakStallTorque, RatedSpeedAtVoltage, SearchPriority, "
				+ " MotorVoltageRating, "
				+ " Capacitance, "
				+ " DriveVoltageRating, "
				+ " VoltageSetting, "
				+ " VShuntON, "
				+ " IntShuntContPowerCapacity, "
				+ " IntShuntPeakPowerCapacity, "
				+ " ExtShuntContPowerLimit, "
				+ " ExtShuntPeakPowerLimit, "
				+ " MinShuntResistanceLimit,  AmplifierID,  Value, AmplifierFamilyID,DeratingWithBrakes FROM AllSolutions " +  strClause;

			// The same WHERE text is appended here as to the solution query, so every column it
			// names must resolve in both AllSolutions and solutionTSCurve.
			String strTSQuery = "SELECT  AMPLIFIERMOTORCOMBID, PointNo, Torque, Speed, CURVETYPE  FROM solutionTSCurve " + strClause;
			
			//Get Results
			try
			{
				// Both readers stay open for the whole loop, because every solution's curves read
				// from objddrTSCurve while objddrMDCombo is still being advanced.
				objddrMDCombo = m_oDataAccess.getDataReader(strMDQuery);
				objddrTSCurve = m_oDataAccess.getDataReader(strTSQuery);
				
				String strMotorModel1 = "", strDriveModel = "";
				float flMotorInertia = 0, flMotorBrakeInertia = 0;
				int intRankCount = 0;
				
				while(objddrMDCombo.Read())
				{
					m_objSolution = new SystemSizingSolution();
					// The rank is taken before the brake check below, so a skipped row still uses
					// up a rank number.
					m_objSolution.RuntimeRank = intRankCount++;
					
					//MotorModel
					try
					{
						strMotorModel1 = Convert.ToString(objddrMDCombo[0]);
					}
					catch(OleDbException oledbE)
					{
						throw new sellaro.exception.DataException(oledbE);
					}
					
					//Amplifier Model
					strDriveModel = Convert.ToString(objddrMDCombo[1]);
					
					//Get AmplifierMotorCombID
					intAmplifierMotorCombID = objddrMDCombo.GetInt32(2);
					
					//Set Continuous Curve for Solution
					SystemSizingCurve objCurve = new SystemSizingCurve(intAmplifierMotorCombID, "CONTINUOUS");
					// The continuous and peak curves of every row get the same curve reader, each
					// tagged with this row's combination ID and its curve type.
					objCurve.setDataSource(objddrTSCurve);
					objCurve.SetPoints();
					m_objSolution.ContinuousCurve = objCurve;
					objCurve = null;
					
					//Set PeakCurve for Solution
					objCurve = new SystemSizingCurve(intAmplifierMotorCombID, "PEAK");
					objCurve.setDataSource(objddrTSCurve);
					objCurve.SetPoints();
					m_objSolution.PeakCurve = objCurve;
					objCurve = null;
					
					//Set Motor Rotor inertia
					flMotorInertia = Convert.ToSingle(objddrMDCombo[3]);
					flMotorBrakeInertia = Convert.ToSingle(objddrMDCombo[4]);
					
					//Hack to eliminate the case where an outside item used to be placed into the MotorDriveRecord, or
					//OptionSelected table.  This signified an incompatible motor-drive combination, where
					//brakes cannot be mounted on the motor.
					if ((hasBrake()==true)&&(flMotorBrakeInertia==-1))
					{
						// The solution built so far is dropped because Add is never reached. Its
						// rank number is still used up.
						continue;
					}
					
					//Set Row
					m_objSolution.setStringValue("MOTORMODEL", strMotorModel1, UnitSelection.getDefaultUnitID(999));
					m_objSolution.setStringValue("DRIVEMODEL", strDriveModel, UnitSelection.getDefaultUnitID(999));
					m_objSolution.setFloatValue("MOTOR_INERTIA", flMotorInertia, SI_INERTIA_UNIT);
					m_objSolution.setFloatValue("MOTOR_INERTIA_BRAKE", flMotorBrakeInertia, SI_INERTIA_UNIT);
					// SYS_VOLTAGE is stored twice: as the Text column (6) in string form and as
					// the Value column (22) in float form.
					m_objSolution.setStringValue("SYS_VOLTAGE", Convert.ToString(objddrMDCombo[6]), VOLT_UNIT);
					float flVoltageValue = System.Convert.ToSingle(objddrMDCombo[22]);
					m_objSolution.setFloatValue("SYS_VOLTAGE",flVoltageValue , VOLT_UNIT);
					float flContTorque = System.Convert.ToSingle(objddrMDCombo[7]);
					m_objSolution.setFloatValue("CONTINUOUS_TORQUE", flContTorque, NM_UNIT);
					m_objSolution.setFloatValue("PEAK_TORQUE", System.Convert.ToSingle(objddrMDCombo[8]), NM_UNIT);
					m_objSolution.setFloatValue("RATED_SPEED", System.Convert.ToSingle(objddrMDCombo[9]), RPM_UNIT);
					m_objSolution.setFloatValue("SYSTEM_RANK", System.Convert.ToSingle(objddrMDCombo[10]), UnitSelection.getDefaultUnitID(999));
					m_objSolution.setFloatValue("MOTOR_VOLTAGERATING", System.Convert.ToSingle(objddrMDCombo[11]), UnitSelection.getDefaultUnitID(999));
					m_objSolution.setFloatValue("AMPLIFIER_FAMILY_ID", System.Convert.ToSingle(objddrMDCombo[23]), UnitSelection.getDefaultUnitID(999));
					m_objSolution.setFloatValue("DERATING_FACTOR_BRAKE", System.Convert.ToSingle(objddrMDCombo[24]), NM_UNIT);

					// Reads the remaining columns of the current row, so it must be called before
					// the next Read.
					AmplifierData objAmpData = getAmplifierDataFromRS(objddrMDCombo);
					m_objSolution.AmplifierData = objAmpData;
					
					m_vecSolutionList.Add(m_objSolution);
				}//End of objddrMDCombo.Read()

			}//End of try
			catch(OleDbException oledbE)
			{
				// Database errors are rethrown as the sizing DataException type, so callers do not
				// depend on OleDb.
				throw new sellaro.exception.DataException(oledbE);
			}
			finally
			{
				// Runs on success and on error, so neither reader is left open. Either may still
				// be null if the first getDataReader call failed.
				if(objddrMDCombo != null)
					objddrMDCombo.Close();
				if(objddrTSCurve != null)
					objddrTSCurve.Close();
				objddrTSCurve = null;
				objddrMDCombo = null;
			}
			//Solution List for All is built
		}

		/// <summary>
		/// Fills in available points for each solution, runs six pass/fail checks, records the
		/// failed parameter names or the inertia ratio, and finally sorts the list.
		/// </summary>
		private void doOptimumValidation()
		{
			// Search values are read in SI form, the same form in which the solution values are
			// read below. Tolerances are percentages.
			float flTorqueSearchValue = m_objSearchCriteria.getSIValue("PEAK_TORQUE");
			float flPeakTorqueTolerance = m_objSearchCriteria.getTolerance("PEAK_TORQUE");

			float temp2 = m_objSearchCriteria.getFloatValue("PEAK_TORQUE_SPEED");
			float flPeakTorqueSpeedSearchValue = m_objSearchCriteria.getSIValue("PEAK_TORQUE_SPEED");
			float flPeakTorqueSpeedTolerance = m_objSearchCriteria.getTolerance("PEAK_TORQUE_SPEED");

			float flRMSTorqueSearchValue = m_objSearchCriteria.getSIValue("CONT_TORQUE");
			float flRMSTorqueTolerance = m_objSearchCriteria.getTolerance("CONT_TORQUE");

			float flRMSTorqueSpeedSearchValue = m_objSearchCriteria.getSIValue("CONT_TORQUE_SPEED");
			float flRMSTorqueSpeedTolerance = m_objSearchCriteria.getTolerance("CONT_TORQUE_SPEED");

			float flSpeedSearchValue = m_objSearchCriteria.getSIValue("MAX_SPEED");
			float flSpeedTolerance = m_objSearchCriteria.getTolerance("MAX_SPEED");

			float flInertiaSearchValue = m_objSearchCriteria.getSIValue("ROTOR_INERTIA");
			float flInertiaTolerance = m_objSearchCriteria.getTolerance("ROTOR_INERTIA");

			SystemSizingSolution objSolution = null;
			String strMotor = null, strDriveFamily = null;
			Curve objPeakCurve = null;
			Point rmsPoint = new Point();

			Curve objContinuousPeakTorqueCurve = null;
			Point peakPoint = new Point();
			
			bool flag1 = false, flag2 = false, flag3 = false, flag4 = false, flag5 = false, flag6 = false;
			float flInertiaRatio = 0;
			int intSelectedCount = 0;
			// Doubles as the solution's list index, which is what the valid-solution mapping
			// stores.
			int p_coutner = 0;

			while (p_coutner < m_vecSolutionList.Count)
			{
				flInertiaRatio = 0;

				objSolution = (SystemSizingSolution)m_vecSolutionList[p_coutner];
				strMotor = objSolution.getStringValue("MOTORMODEL");
				strDriveFamily = objSolution.getStringValue("DRIVEMODEL");

				//Compute available torque,speed point
				peakPoint.setXYValues(flPeakTorqueSpeedSearchValue, flTorqueSearchValue);
				objSolution.PeakPoint = peakPoint;

				//Compute available torque at the available speed
				objPeakCurve = objSolution.PeakCurve;

				// With no speed requirement, the catalog peak torque at speed 0 is used instead of
				// a point on the curve.
				if(flPeakTorqueSpeedSearchValue == 0)
				{
					Point objAvailablePeakPoint = new Point();
					objAvailablePeakPoint.setXYValues(0, objSolution.getSIValue("PEAK_TORQUE"));
					objSolution.AvailablePeakPoint = objAvailablePeakPoint;
				}
				else
				{
				// AvailablePeakPoint is assigned here only when the peak curve has at least one
				// point.
				if(objPeakCurve.NoOfPoints > 0)
				{
					float flAvailablePeakTorque = validateForTSCurve(objPeakCurve, objSolution.PeakPoint);
					Point objAvailablePeakPoint = new Point();
					objAvailablePeakPoint.setXYValues(objSolution.PeakPoint.XValue, flAvailablePeakTorque);
					objSolution.AvailablePeakPoint = objAvailablePeakPoint;
				}						
				}

				//Compute available speed at the available torque
				objContinuousPeakTorqueCurve = objSolution.ContinuousCurve;
				rmsPoint.setXYValues(flRMSTorqueSpeedSearchValue, flRMSTorqueSearchValue);
				objSolution.ContinuousPoint = rmsPoint;

				if(flRMSTorqueSpeedSearchValue == 0)
				{
					Point objAvailableContPoint = new Point();
					float flContTorque = objSolution.getSIValue("CONTINUOUS_TORQUE");
					objAvailableContPoint.setXYValues(0, flContTorque);
					objSolution.AvailableContinuousPoint = objAvailableContPoint;
				}
				else
				{
				if(objContinuousPeakTorqueCurve.NoOfPoints > 0)
				{
					float flAvailableRMSTorque = validateForTSCurve(objContinuousPeakTorqueCurve, objSolution.ContinuousPoint);
					Point objAvailableContPoint = new Point();
					objAvailableContPoint.setXYValues(objSolution.ContinuousPoint.XValue, flAvailableRMSTorque);
					objSolution.AvailableContinuousPoint = objAvailableContPoint;
				}
				}

				//Compare available values and actual values
				float flSearchValue = 0;
				float flAvailableValue = 0;
				float flTolerance = 0;
				float flMaxValue = 0;
				float flMinValue = 0;
				String strFailParam = "";
				
				//Compare Peak torque
				flSearchValue = objSolution.MinimumPeakTorque;
				flAvailableValue = objSolution.AvailablePeakPoint.YValue;
				flTolerance = flPeakTorqueTolerance;
				// Only the lower bound is used for the pass test. For example, a minimum of 10
				// with 20% tolerance gives flMinValue 8, so an available 8.5 passes.
				flMaxValue = flSearchValue * (1+(flTolerance/100));
				flMinValue = flSearchValue * (1-(flTolerance/100));

				strFailParam  = "";
				
				if(flMinValue <= flAvailableValue)
				{
						flag1 = true;
				}
				else
				{
					strFailParam += "#PEAKTORQUE#";
				}

			
				//Compare Peak torque speed 
				flSearchValue = flPeakTorqueSpeedSearchValue;
				flAvailableValue = objSolution.AvailablePeakPoint.XValue;
				flTolerance = flPeakTorqueSpeedTolerance;
				flMaxValue = flSearchValue * (1+(flTolerance/100));
				flMinValue = flSearchValue * (1-(flTolerance/100));

				// A zero speed search value skips the check, which matches the speed-0 available
				// point set above.
				if(flSearchValue == 0)
				{
					flag2 = true;
				}
				else
				{
				if(flMinValue <= flAvailableValue)
				{
						flag2 = true;
				}
				else
				{
					strFailParam  += "#PEAKTORQUESPEED#";
				}
				}
				

				//Compare Continuous torque 
				flSearchValue = objSolution.RMSTorque;
				flAvailableValue = objSolution.AvailableContinuousPoint.YValue;
				flTolerance = flRMSTorqueTolerance;
				flMaxValue = flSearchValue * (1+(flTolerance/100));
				flMinValue = flSearchValue * (1-(flTolerance/100));

				if(flMinValue <= flAvailableValue)
				{
						flag3 = true;
				}
				else
				{
					strFailParam += "#RMSTORQUE#";
				}
				


				//Compare RMS torque speed 
				flSearchValue = flRMSTorqueSpeedSearchValue;
				flAvailableValue = objSolution.AvailableContinuousPoint.XValue;
				flTolerance = flRMSTorqueSpeedTolerance;
				flMaxValue = flSearchValue * (1+(flTolerance/100));
				flMinValue = flSearchValue * (1-(flTolerance/100));

				if(flSearchValue == 0)
				{
					flag4 = true;
				}
				else
				{
				if(flMinValue <= flAvailableValue)
				{
						flag4 = true;
				}
				else
				{
					strFailParam += "#CONTTORQUESPEED#";
				}
				}

				//Compare Speed
				flSearchValue = objSolution.getSIValue("RATED_SPEED");
				// The roles flip here: the search speed supplies the bounds and the rated speed is
				// tested. For example, MAX_SPEED 3000 with 10% gives a minimum of 2700, so a rated
				// speed of 2800 passes.
				flAvailableValue = flSpeedSearchValue;
				flTolerance = flSpeedTolerance;
				flMaxValue = flAvailableValue * (1+(flTolerance/100));
				flMinValue = flAvailableValue * (1-(flTolerance/100));

				if(flMinValue <= flSearchValue)
					flag5 = true;
				else
					strFailParam += "#SPEED#";


				//Compare Inertia
				flSearchValue = flInertiaSearchValue;
				// With a brake requested, the brake inertia column is compared instead of the
				// plain rotor inertia.
				if(hasBrake())
					flAvailableValue = objSolution.getSIValue("MOTOR_INERTIA_BRAKE");
				else
					flAvailableValue = objSolution.getSIValue("MOTOR_INERTIA");


				flTolerance = flInertiaTolerance;
					
				// The ratio is search inertia over motor inertia, for example 0.006/0.002 = 3. It
				// stays 0 when the motor inertia is 0, which avoids a divide by zero.
				if(flAvailableValue != 0)
					flInertiaRatio = flSearchValue / flAvailableValue;

				flMaxValue = flSearchValue * (1+(flTolerance/100));
				flMinValue = flSearchValue * (1-(flTolerance/100));
				if(flMinValue <= flAvailableValue)
				{
						flag6 = true;
				}
				else
				{
					strFailParam += "#INERTIA#";
				}
				
				//Drive motor condition validation
				if(flag1 && flag2 && flag3 && flag4 && flag5 && flag6)
				{
					objSolution.InertiaRatio = flInertiaRatio;				
					objSolution.SelectedStatus = 1;
					
					intSelectedCount++;
					// Uses the current count as the next key, so keys run 0, 1, 2 in selection
					// order. For example, if solutions 0 and 2 pass, the mapping is {0:0, 1:2}.
					m_HashValidSolutionIndexMapping[m_HashValidSolutionIndexMapping.Count] = p_coutner;
				}
				else
				{
					objSolution.ParameterFailed = strFailParam;
					objSolution.SelectedStatus = 2;
				}
				// The flags are declared outside the loop, so they must be reset here. Otherwise a
				// pass on one solution would carry over to the next.
				flag1 = false;
				flag2 = false;
				flag3 = false;
				flag4 = false;
				flag5 = false;
				flag6 = false;
				
				p_coutner++;
			}//end while()

			m_intSelectedCount = intSelectedCount;
						
			//Sorting
			float flSortField = m_objSearchCriteria.getFloatValue("RESULTS_SORTFIELD");
			float flSortOrder = m_objSearchCriteria.getFloatValue("RESULTS_SORTORDER");
			
			// The sort field and order are read as floats and truncated to int before being passed
			// on.
			sort((int)flSortField, (int)flSortOrder);
		}
		
		/// <summary>
		/// True only when WITH_BRAKE equals "YES" in any letter case. A missing entry raises
		/// CollectionException, which is treated as no brake.
		/// </summary>
		public override bool hasBrake()
		{
			try
			{
				if("YES".Equals(m_objSearchCriteria.getStringValue("WITH_BRAKE").ToUpper()))
					return true;
				else
					return false;
			}
			catch(CollectionException ex)
			{
				return false;
			}
		}

		/// <summary>
		/// Splits on "$" and ORs one ID test per piece, each passed through toSqlNumber. For
		/// example, "12$15" gives "( (AmplifierData.AmplifierID =12) OR
		/// (AmplifierData.AmplifierID=15) )".
		/// </summary>
		protected virtual string getAmpModelFilterClause(string filterString)
		{
			string clause = "";
			string delim = "$";		
			while (filterString.IndexOf(delim) != -1) {
			
				clause = clause + " (AmplifierData.AmplifierID =" +
					toSqlNumber(filterString.Substring(0, filterString.IndexOf(delim))) + ") OR "
					;
				filterString = filterString.Substring(filterString.IndexOf(delim) + delim.Length);			
			}
		
			clause = clause + " (AmplifierData.AmplifierID=" +
				toSqlNumber(filterString) + ") ";		
		
			return "(" + clause + ")";
		}

		/// <summary>
		/// Keeps only text that parses as a long in invariant culture, returned in canonical form:
		/// " 42" gives "42" and "abc" gives "NULL". A NULL comparison matches no rows.
		/// </summary>
		private static string toSqlNumber(string value)
		{
			long number;
			if (value != null && long.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out number))
				return number.ToString(CultureInfo.InvariantCulture);
			return "NULL";
		}
		#endregion
	}
}
