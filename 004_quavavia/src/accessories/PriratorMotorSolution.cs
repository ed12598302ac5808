/*
 * Describes one candidate motor-and-drive pairing and exposes the values a sizing result needs.
 * The constructor builds a table of named Parameter entries, and motor and drive names and the
 * system rank are read back from that table. Torque, speed and power come from the continuous and
 * peak operating points, which callers can replace. Rank, status, inertia ratio, inertia
 * difference and the failed-parameter text are plain fields that callers set and read.
 * initializeParameters must run before any keyed lookup, which is why the constructor calls it
 * first.
 */
namespace quavavia.accessories
{
	public class PriratorMotorSolution : sellaro.sizing.MotorSolution
	{
		internal float fltInertiaRatio = 0.0f;
		/// <summary>
		/// Starts at 3 and is returned unchanged by SelectedStatus until a caller assigns another
		/// value.
		/// </summary>
		internal int m_intStatus = 3;
		internal float m_fltDiff = 0.0F;
		/// <summary>
		/// Starts as an empty string, not null, so ParameterFailed can be read before any check has
		/// set it.
		/// </summary>
		internal string m_strParamFailed ="";
		private int m_intRank =0;

		/// <summary>
		/// The curve collections and points are created with the object, so their getters return a
		/// non-null value unless a caller assigns null.
		/// </summary>
		private sellaro.sizing.CurveCollection m_objContCurveCollection = new sellaro.sizing.CurveCollection() ;
		private sellaro.sizing.CurveCollection m_objPeakCurveCollection = new sellaro.sizing.CurveCollection() ;
		private sellaro.sizing.Point objContPoint = new sellaro.sizing.Point() ;
		private sellaro.sizing.Point objPeakPoint = new sellaro.sizing.Point() ;
		private sellaro.sizing.Point objAvailablePeakPoint = new sellaro.sizing.Point() ;
		private sellaro.sizing.Point objAvailableContinuousPoint = new sellaro.sizing.Point();
		protected string m_strMotorPN;
		protected string m_strDrivePN;

		public PriratorMotorSolution()
		{
			// Fills the parameter table that MotorPN, DrivePN, SystemRank and getParameter look
			// up. A keyed read made before this call would find no entry.
			initializeParameters();
		}

		// IMPLEMENTATION OF VIRTUAL METHODS OF MOTOR SIZING ABSTRACT CLASS
		public override sellaro.sizing.CurveCollection ContinuousCurveCollection 
		{
			get
			{
				return m_objContCurveCollection ;
			}
			set
			{
				 m_objContCurveCollection = value;
			}		
		}

		public override sellaro.sizing.CurveCollection PeakCurveCollection 
		{
			get 
			{
				return m_objPeakCurveCollection ;
			}
			set 
			{
				 m_objPeakCurveCollection  = value ;
			}
		}
	
		public override sellaro.sizing.Point ContinuousPoint 
		{
			get 
			{
				return  objContPoint ;
			}
			set 
			{
				objContPoint = value ;
			}
		}

		public override sellaro.sizing.Point PeakPoint 
		{
			get 
			{
				return objPeakPoint ;
			}
			set 
			{
				objPeakPoint = value ;
			}
		}
		
		public virtual sellaro.sizing.Point AvailablePeakPoint
		{
			get
			{
				return objAvailablePeakPoint;
			}
			set
			{
				objAvailablePeakPoint = value;
			}
		}

		public virtual sellaro.sizing.Point AvailableContinuousPoint
		{
			get
			{
				return objAvailableContinuousPoint;
			}
			set
			{
				objAvailableContinuousPoint = value;
			}
		}
		
		public override string MotorPN 
		{
			get 
			{
				// Reads the MOTORMODEL entry, which keeps the initial text "---" until a caller
				// stores a real model name.
				return getStringValue("MOTORMODEL");
			}
		}
		
		public override string DrivePN 
		{
			get 
			{
				return getStringValue("DRIVEMODEL");
			}
		}

		public override float InertiaRatio 
		{
			get 
			{
				return fltInertiaRatio ;
			}
			set 
			{
				fltInertiaRatio = value;
			}
		}

		public override int SelectedStatus
		{
			get
			{
				return m_intStatus ;
			}
			set
			{
				m_intStatus = value ;
			}
		}

		public override string ParameterFailed
		{
			get
			{
				return m_strParamFailed;
			}
			set
			{
				m_strParamFailed = value;
			}
		}

		public override int RuntimeRank
		{
			get
			{
				return m_intRank;
			}
			set
			{
				m_intRank = value;
			}
		}

		// end of virtual method implementation  

		// PRIRATOR SPECIFIC VIRTUAL METHODS
		public virtual float SystemRank 
		{
			get 
			{
				// Comes from the SYSTEM_RANK parameter, which starts at -1f. It is separate from
				// RuntimeRank, which reads only the m_intRank field.
				return getFloatValue("SYSTEM_RANK");
			}
		}

		public virtual float RMSTorque 
		{
			get 
			{
				// Reads whatever Point currently sits in the continuous-point field, so assigning
				// ContinuousPoint changes this value and every value derived from it.
				return objContPoint.YValue ;
			}
		}
	
		public virtual float MinimumPeakTorque 
		{
			get 
			{
				return objPeakPoint.YValue ;
			}
		}

		public virtual float ContinuousHP 
		{
			get 
			{
				// Divides by 746, the number of watts in one horsepower. For example, an RMSTorque
				// of 2 and a MaxSpeed of 373 give 746, which becomes 1.
				float fltContHP = SystemPowerW / 746f ;
				return fltContHP ;
			}
		}

		public virtual float SystemPowerW 
		{
			get 
			{
				// RMSTorque is the continuous point's Y and MaxSpeed is the peak point's X. This
				// mixes the two points, so replacing either one changes the power and the
				// horsepower.
				float fltSystemPower = RMSTorque * MaxSpeed  ;
				return fltSystemPower ;
			}
		}

		public virtual float MaxSpeed 
		{
			get 
			{
				// Taken from the peak point's X value, not from the MAXSPEED parameter stored in
				// the table.
				return objPeakPoint.XValue  ;
			}
		}

		public override bool SelectedID 
		{
			get 
			{
				return m_bID ;
			}
			set 
			{
				m_bID  = value ;
			}
		}
		
		public virtual float InertiaDiff 
		{
			get 
			{
				return m_fltDiff;
			}
			set 
			{
				m_fltDiff = value;
			}
		}

		// end of virtual methods
		public override string GearPN 
		{
			get 
			{
				// Always null, so callers reading GearPN for this solution must handle a null part
				// number.
				return null ;
			}
		}

		//*******************************METHODS SUPPORTED BY PRIRATOR********************************//
		/// <summary>
		/// Get the parameter object for the specified Parameter ID.
		/// </summary>
		/// <param name="index">Paramter ID for the parameter </param>
		/// <returns>Parameter object for the specified Parameter ID. </returns>
		public virtual sellaro.sizing.Parameter getParameter(string index) 
		{
			// A key with no entry gives null here, and that null is turned into a
			// CollectionException naming the key. Callers therefore never get null back.
			sellaro.sizing.Parameter objParameter = (sellaro.sizing.Parameter) m_objHash[index] ;
			if (objParameter == null)
				throw new sellaro.exception.CollectionException("Invalid index value - "+index+"! Please use constants as provided in the component class only" ) ;
			return objParameter ;
		}
		//*******************************PROTECTED METHODS********************************//
		/// <summary>
		/// Method to initialize the hashtable with the default Parameter values 
		/// </summary>
		protected override void initializeParameters() 
		{
			sellaro.sizing.Parameter objParam1, objParam2, objParam3, objParam4, objParam5, objParam6, objParam7, objParam8, objParam9, objParamA ;
			sellaro.sizing.Parameter objParamB, objParamC, objParamD, objParamE, objParamF, objParamG, objParamH, objParamI, objParamJ, objParamK, objParamL, objParamM ;
			sellaro.sizing.Parameter objParamN, objParamO, objParamP, objParamR, objParamS ;

			// The two model entries start with the text "---" and 0.0f. Every other entry starts
			// with an empty string and -1f, so -1f marks a numeric value that no caller has set
			// yet.
			objParam1 = new sellaro.sizing.Parameter("MOTORMODEL", 1, "---", 0.0f 
				,sellaro.units.UnitSelection.getDefaultUnitID(3), 3, false);
			objParam2 = new sellaro.sizing.Parameter("DRIVEMODEL", 1, "---", 0.0f 
				,sellaro.units.UnitSelection.getDefaultUnitID(3), 3, false);
			objParam3 = new sellaro.sizing.Parameter("DRIVE_C_CURRENT", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(19), 19, false);
			objParam4 = new sellaro.sizing.Parameter("DRIVE_P_CURRENT", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(19), 19, false);
			objParam5 = new sellaro.sizing.Parameter("MAXSPEED", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(3), 3, false);
			objParam6 = new sellaro.sizing.Parameter("MOTOR_INERTIA", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(11), 11, false);
			objParam7 = new sellaro.sizing.Parameter("MOTOR_INERTIA_BRAKE", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(11), 11, false);
			objParam8 = new sellaro.sizing.Parameter("MOTOR_C_CURRENT", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(19), 19, false);
			objParam9 = new sellaro.sizing.Parameter("MOTOR_P_CURRENT", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(19), 19, false);
			objParamA = new sellaro.sizing.Parameter("SYS_VOLTAGE", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(22), 22, false);
			objParamB = new sellaro.sizing.Parameter("SYS_POWER", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(12), 12, false);
			objParamC = new sellaro.sizing.Parameter("SYS_HP", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(12), 12, false);
			objParamD = new sellaro.sizing.Parameter("CONTINUOUS_TORQUE", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(10), 10, false);
			objParamE = new sellaro.sizing.Parameter("PEAK_TORQUE", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(10), 10, false);
			objParamF = new sellaro.sizing.Parameter("SYS_EFFICIENCY", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 10, false);
			objParamG = new sellaro.sizing.Parameter("DEFAULT_FREQ", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 10, false);
			objParamH = new sellaro.sizing.Parameter("RATED_SPEED", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(3), 10, false);
			objParamI= new sellaro.sizing.Parameter("RATED_TORQUE", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(10), 10, false);
			objParamJ = new sellaro.sizing.Parameter("SYSTEM_RANK", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			
			objParamK = new sellaro.sizing.Parameter("FREQUENCY1", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamL = new sellaro.sizing.Parameter("FREQUENCY2", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamM = new sellaro.sizing.Parameter("FREQUENCY3", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamN = new sellaro.sizing.Parameter("FREQUENCY4", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamO = new sellaro.sizing.Parameter("FREQUENCY5", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamP = new sellaro.sizing.Parameter("FREQUENCY6", 2, "", -1f 
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			// These two objects are stored under the MOTORLINK and DRIVELINK keys below.
			// getParameter looks up the key given to setParameter, not the name passed to the
			// constructor.
			objParamR = new sellaro.sizing.Parameter("FREQUENCY6", 1, "", -1f
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);
			objParamS = new sellaro.sizing.Parameter("FREQUENCY6", 1, "", -1f
				,sellaro.units.UnitSelection.getDefaultUnitID(999), 999, false);

			// storing the parameters into the hashtable
			setParameter("MOTORMODEL", objParam1);
			setParameter("DRIVEMODEL", objParam2);
			setParameter("DRIVE_C_CURRENT", objParam3);
			setParameter("DRIVE_P_CURRENT", objParam4);
			setParameter("MAXSPEED", objParam5);
			setParameter("MOTOR_INERTIA", objParam6);
			setParameter("MOTOR_INERTIA_BRAKE", objParam7);
			setParameter("MOTOR_C_CURRENT", objParam8);
			setParameter("MOTOR_P_CURRENT", objParam9);
			setParameter("SYS_VOLTAGE", objParamA);
			setParameter("SYS_POWER", objParamB);
			setParameter("SYS_HP", objParamC);
			setParameter("CONTINUOUS_TORQUE", objParamD);
			setParameter("PEAK_TORQUE", objParamE);
			setParameter("SYS_EFFICIENCY", objParamF);
			setParameter("DEFAULT_FREQ", objParamG);
			setParameter("RATED_SPEED", objParamH);
			setParameter("RATED_TORQUE", objParamI);
			setParameter("SYSTEM_RANK", objParamJ);
			
			setParameter("FREQUENCY1", objParamK);
			setParameter("FREQUENCY2", objParamL);
			setParameter("FREQUENCY3", objParamM);
			setParameter("FREQUENCY4", objParamN);
			setParameter("FREQUENCY5", objParamO);
			setParameter("FREQUENCY6", objParamP);
			setParameter("MOTORLINK", objParamR);
			setParameter("DRIVELINK", objParamS);
			
			// Setting the locals to null does not affect the Parameter objects, which the table
			// still references.
			objParam1=null;
			objParam2=null;
			objParam3=null;
			objParam4=null;
			objParam5=null;
			objParam6=null;
			objParam7=null;
			objParam8=null;
			objParam9=null;
			objParamA=null;
			objParamB=null;
			objParamC=null;
			objParamD=null;
			objParamE=null;
			objParamF=null;
			objParamG=null;
			objParamH=null;
			objParamI=null;
			objParamJ=null;
			objParamK=null;
			objParamL=null;
			objParamM=null;
			objParamN=null;
			objParamO=null;
			objParamP=null;
			objParamR=null;
			objParamS=null;
		}
	}
}
