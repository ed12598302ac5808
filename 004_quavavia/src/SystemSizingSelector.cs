/*
 * Ranks motor and drive combinations read from a database against a multi-segment motion profile
 * and marks which ones meet the required torque, speed and inertia margins. A caller opens the
 * data connection with initializeResources, assigns Reflections (one entry per segment) and
 * ApplicationPreferences, then calls ComputeSolutions. ComputeSolutions loads amplifier-shunt
 * groups, reads every matching combination with its speed-torque curves, derives each
 * combination's peak and continuous operating points, and tests them against the curves and the
 * preference margins. Accepted solutions are indexed in m_HashValidSolutionIndexMapping, which
 * sort rebuilds whenever the solution list is reordered, and closeResources releases the
 * connection.
 */
namespace quavavia
{
	using System;
	using System.Data.OleDb;
	using System.Collections;
	using sellaro.exception;
	using sellaro.webcd;
	using sellaro.dal;
	using sellaro.units;
	using sellaro.sizing;
	using quavavia.shunt;
	using quavavia.velsavan;

	/// <summary>
	/// Holds the state of one sizing run: the solution list, the shunt lookups and the peak and RMS
	/// figures that ComputeSolutions refreshes. Callers call initializeResources first and
	/// closeResources afterwards.
	/// </summary>
	public class SystemSizingSelector :MotorSelector
	{
		public const int SORT_ASCENDING=0;
		public const int SORT_DESCENDING=1;
		/// <summary>
		/// Both factors are 1.0, so the scaled values equal the computed ones. SafetyFactorTorque
		/// scales peak torque, while SafetyFactorMaxVelocity scales both the continuous-point
		/// torque and the velocity check.
		/// </summary>
		private const float SafetyFactorTorque=1.0f;
		private const float SafetyFactorMaxVelocity=1.0f;
		//
		// Instance variables
		//
		protected ArrayList m_vecSolutionList=ArrayList.Synchronized(new ArrayList(10));

		//Index mapping in case of TotalSolutionSize>SelectedSolutionSize
		protected Hashtable m_HashValidSolutionIndexMapping=Hashtable.Synchronized(new Hashtable());

		//Stores List of shunts against an amplifier id
		protected Hashtable m_hashAmpShuntCombination=Hashtable.Synchronized(new Hashtable());

		//Stores shunt data against a shunt id
		protected Hashtable m_hashExternalShunts=Hashtable.Synchronized(new Hashtable());
	
		/// <summary>
		/// doOptimumValidation fills this list with every solution in rank-then-inertia order and
		/// sets each entry's InertiaRatio. ComputeSolutions clears it at the start of each run.
		/// </summary>
		private ArrayList m_objFinalFilter=ArrayList.Synchronized(new ArrayList(10));
		/// <summary>
		/// Set only after ensureDalConnection succeeds; ComputeSolutions refuses to run while it is
		/// false.
		/// </summary>
		protected bool IsResourceInitialized=false;
		/// <summary>
		/// These two flags let ensureDalConnection and closeDalConnection be called repeatedly
		/// without reopening or closing twice.
		/// </summary>
		protected bool m_bIsConOpen=false;
		protected bool m_bIsDalInitialised=false;
		protected OleDbCommand m_stTorqueSpeedData=null;
		protected StdDataAccess m_oDataAccess=null;
		/// <summary>
		/// Number of solutions accepted by the last doOptimumValidation, exposed as
		/// SelectedSolutionCount.
		/// </summary>
		protected int m_intSelectedCount=0;
		/// <summary>
		/// fetchAllSolutions reassigns this to each new solution it reads, so after a run it refers
		/// to the last row read. doOptimumValidation only checks that it is not null.
		/// </summary>
		protected SystemSizingSolution m_objSolution=new SystemSizingSolution();
		protected quavavia.accessories.MSPreferences m_objPref=null;
		/// <summary>
		/// Working values for calculateFinalReflections, rewritten for each solution. After the
		/// loop they hold the last solution's figures, except the velocity and RMS speed values,
		/// which do not depend on the motor.
		/// </summary>
		private float m_fltPeakTorque=0;
		private float m_fltMaxVelocity=0;
		private float m_fltReqRMS=0;
		/// <summary>
		/// Largest reflection inertia over all segments, without motor inertia. It is reset by
		/// ComputeSolutions and is the numerator of every inertia ratio.
		/// </summary>
		private float m_fSysInertia=0;
		private float m_fltPeakSpeed=0;
		private float m_fltPeakVelocity=0;
		private float m_fltTotRMSSpeed=0;
		/// <summary>
		/// Set from each segment's OSPLUSUCOVER200 value divided by 200; see the factor example in
		/// calculateFinalReflections.
		/// </summary>
		private float fJp=0; //Jp: Ratio of predominant frequency of oscillation to saftey frequency limit of system
		
		//The minimum inertiaRatio of the SelectedSolutions
		private float m_fInertia=-1;

		//The minimum inertiaRatio of the AllSolutions
		private float m_fInertiaTot=-1;

		//Contains the Values of the Final Reflection
		private Reflections m_finalReflections;
		//Number of Reflections Object PaassedFrom The Master app
		private int m_intReflectionsCount;
		//Preferences
		private string m_strApplicationPreferences;

		//CmpFileOuputWriter object to allow Debugging
		private CmpFileOutputWriter m_objFOWriter=null;

		//debug flag
		private bool m_boolDebug=false;

		/// <summary>
		/// RMS of the external torque alone over the cycle. It ignores motor inertia, so every
		/// solution yields the same value.
		/// </summary>
		private float m_PreMotorContTorque=0.0f;

		/// <summary>
		/// Stored by sort so callers can see which field and order the list is currently sorted by.
		/// </summary>
		private int lastSortField,lastSortOrder;

		public virtual Reflections Reflections 
		{
			set
			{
				this.m_finalReflections=value;
				// The count is captured here. The segment loops in calculateFinalReflections use
				// this cached value rather than the live collection count.
				m_intReflectionsCount=m_finalReflections.Count;
			}
		}

		public virtual string ApplicationPreferences 
		{
			set
			{
				m_strApplicationPreferences=value;
			}
		}
	
		/// <summary>
		/// Counts all fetched solutions, accepted and rejected. Rows skipped for missing braked
		/// inertia are not included.
		/// </summary>
		public virtual int TotalSolutionCount 
		{
			get { return m_vecSolutionList.Count;}
		}

		/// <summary>
		/// Accepted solutions only; valid positions for getSelectedSolutionIndexMapping run from 0
		/// to this value minus one.
		/// </summary>
		public virtual int SelectedSolutionCount 
		{
			get { return m_intSelectedCount;}
		}

		public virtual float SystemInertia 
		{
			get { return m_fSysInertia;}
		}
		//
		//PreMotor contiuous torque value
		//
		public virtual float PreMotorContTorque
		{
			get
			{
				return m_PreMotorContTorque;
			}
		}
		//
		//The minimum inertiaRatio of the Selected Solutions.
		//
		public virtual float SmallestSelInertiaRatio
		{
			get { return m_fInertia;}
		}
		//
		//The minimum inertiaRatio of the Optimum Solutions.
		//
		public virtual float SmallestInertiaRatio
		{
			get { return m_fInertiaTot;}
		}
		//
		//Prints Debug information In XML format
		//
		public virtual CmpFileOutputWriter XMLOutputter
		{
			set
			{
				m_objFOWriter=value;
			}
		}

		//
		//For Setting the debug flag
		//
		public virtual bool DebugStatus
		{
			set
			{
				m_boolDebug=value;
			}
		}

		
		//
		//Returns the Segment Number which has got the maximum torquie
		//
		public virtual int SegmentNoWithMaxTorque
		{
			get
			{
				// Keeps the first segment whose absolute peak external torque is largest. Torques
				// 3, -5, 5 give segment 1, because the later 5 is not strictly larger. All-zero
				// torques or no segments give 0. Reflections must already be assigned.
				float fMaxTorque=0;
				float fTorque=0;
				int intSegNo=0;
		
				for(int i=0;i<m_finalReflections.Count;i++)
				{
					fTorque=(float)m_finalReflections.items(i).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKEXTERNALTORQUE);
					if(Math.Abs(fTorque)>Math.Abs(fMaxTorque))
					{
						fMaxTorque=fTorque;
						intSegNo=i;
					}
				}
				return intSegNo;
			}
		}


		//returns the Field that was lastly sorted on
		public virtual int CurrentSortField
		{
			get { return lastSortField; }
		}

		//returns the order of lastly Sort
		public virtual int CurrentSortOrder
		{
			get{ return lastSortOrder;}
		}

		//returns the maximum velocity over all segments
		public virtual float MaxVelocityOverAllSegments
		{
			get { return m_fltMaxVelocity; }
		}
		//
		// Other methods
		//
		public SystemSizingSelector()
		{
		}

		//
		//Public interface for setting up resources, call before use of this class
		//
		public virtual void initializeResources() 
		{
			// Once a connection is open, repeated calls do nothing.
			if(IsResourceInitialized==true)
				return;
			try
			{
				ensureDalConnection();
				IsResourceInitialized=true;
			}
			catch(OleDbException ex)
			{
				// On a database error the flag is reset and any partly opened connection is closed
				// before the error is rewrapped as SizingException, so a later call starts from
				// scratch.
				IsResourceInitialized=false;
				closeDalConnection();
				throw new SizingException(ex);
			}
		}
	
		//
		//Public interface for clearing resources, call after use of this class.
		//
		public virtual void closeResources() 
		{
			// After this, ComputeSolutions throws until initializeResources is called again.
			IsResourceInitialized=false;
			closeDalConnection();
		}

		//
		//This method should call FinalReflection and return the total no. of satisfying solutions.Because we don't know for what reasons for what reflection it accepts or rejects.
		//
		public virtual int ComputeSolutions()
		{
			// Every run needs the open connection that initializeResources provides.
			if(!IsResourceInitialized)
				throw new SizingException("Please call initializeResources() before calling computeSolutions()");
			//Making variables zero
			m_fltPeakTorque=0;
			// Run-wide maxima start at zero because calculateFinalReflections only ever raises
			// them. Without this, m_fSysInertia would keep the previous run's largest inertia.
			m_fltMaxVelocity=0;
			m_fltReqRMS=0;
			m_fSysInertia=0;
			m_fltPeakSpeed=0;
			m_fltTotRMSSpeed=0;

			//**gets Application Preferences
			SizingStringFactory modelObj=new SizingStringFactory(m_strApplicationPreferences,"");
			// Preferences parsed here drive the filters, brake choice, margins and sort order used
			// by every later step, so they must load first.
			m_objPref=(quavavia.accessories.MSPreferences)modelObj.loadPreferences(1);
			//Cleares off the old Data
		
			m_vecSolutionList.Clear();
			// Results of the previous run are discarded. The shunt caches are not cleared: entries
			// for a repeated amplifier or shunt id are overwritten or reused.
			m_objFinalFilter.Clear();
			m_HashValidSolutionIndexMapping.Clear();

			// Shunt groups must load before fetchAllSolutions, because getAmplifierDataFromRS
			// looks them up by amplifier id. calculateFinalReflections must run before
			// doOptimumValidation, which reads the peak and continuous points it sets.
			loadAmplifierShuntCombinations();
			//fetches All The Motor & Amplifier Having Torque Contant between specified range
			fetchAllSolutions();
			//calculates the Various Parameters and Finaly Filters The Solutions and Add Them to m_finalSolVector
			calculateFinalReflections();
			//Does Optimum Valiidation done
			doOptimumValidation();
			//
			return TotalSolutionCount;
		}

		//
		//This method may be used to compute solutions starting frm given solution count for the maximum given solutions
		// as given by the value maxCount. Initial call for this function is identical to that of computeSolutions()
		//
		public virtual int ComputeSolutions(int start,int maxCount)
		{
			return 1;
		}

		public virtual int getSelectedSolutionIndexMapping(int idx)
		{
			// Maps a position among accepted solutions to that solution's index in
			// m_vecSolutionList. An unknown position returns 0, which is also a real index, so
			// callers stay below SelectedSolutionCount.
			if(m_HashValidSolutionIndexMapping[idx]==null)
				return 0;
			else
				return (int)m_HashValidSolutionIndexMapping[idx];
		}
	
		public virtual int getSelectedSolutionIndexForAllSolutionIndex(int idx)
		{
			// Reverse lookup by a linear scan over keys 0 to Count-1. A solution index that is not
			// accepted returns 0, the same result as the first accepted position.
			for(int i=0;i<m_HashValidSolutionIndexMapping.Count;i++)
			{
				if((int)m_HashValidSolutionIndexMapping[i]==idx)
				{
					return i;
				}
			}
			return 0;
		}

		public virtual MotorSolution getSolution(int intNo)
		{
			// The index refers to the current order of m_vecSolutionList, which sort changes.
			return (MotorSolution)m_vecSolutionList[intNo];
		}
		//
		// Function for checking if this motor amp combination has brakes or not.
		//
		public virtual bool hasBrake()
		{
			// A case-insensitive YES for WITH_BRAKE means braked inertia is used. A missing
			// parameter raises CollectionException and counts as no brake. m_objPref must already
			// have been loaded by ComputeSolutions.
			try{
				if(m_objPref.getParameter("WITH_BRAKE").StringValue.ToUpper().Equals("YES"))
					return true;
				return false;
			}catch(CollectionException ex)
			{
				return false;
			}
		}
		//
		//Finds out Various Reflections Parameters for Final Solutions
		//
		private void calculateFinalReflections()
		{		
			// For every fetched solution, combines the motor's inertia with each segment's
			// acceleration and external torques. The result is that solution's peak torque and
			// cycle RMS torque, stored as PeakPoint (fastest segment speed, peak torque) and
			// ContinuousPoint (RMS speed, RMS torque) for doOptimumValidation to test against the
			// motor's curves.
			int intSolutionVectorSize=0;
			float fInertia=0;
			float fCalculatedPeakTorque=0,fCalculatedRMSTorque=0;
			float fVelocity=0;
			float fReflectionInertia=0;
			float fInertiaTot=0;
			float fTotalDSpeedTime=0;
			float fTotalTime=0;
			float fTot_MtrInertia=0;
			float fSumForSpeedRMS=0;
			float fRMSSpeed=0;
			float fRMSDSpeedQuad=0;
			float fTotalCycleTime=0;
			float fSegmentTime=0;
			float fPeakFactor=0,fRMSFactor=0;
			float fParameter=0;
			float fPeakExternalTorque=0,fRMSExternalTorque=0;
			float fInertiaTorque=0;
			string strConstant="";
			int intSegNo;
			int temp=0;
			string strMotor,strDrive;
			float fltSystemVoltage=0;

			Point objPeakPoint=null;
			Point objContPoint=null;

			if(m_vecSolutionList==null)
				throw new SizingException("Data should be fetched from the database first before doing the Final Reflection.To do this Call FetchAllSolutions first else there might not be any data present in the source.");
			m_PreMotorContTorque=0;
			intSolutionVectorSize=m_vecSolutionList.Count;
			// An empty fetch stops the run here. ComputeSolutions therefore throws rather than
			// returning zero when the filters match no rows or every row was skipped for missing
			// braked inertia.
			if(intSolutionVectorSize==0)
				throw new SizingException("There is no Motor Drive Combination available.");

			// Whenever DebugStatus is true, m_objFOWriter must have been set through XMLOutputter,
			// since every debug line dereferences it.
			if(m_boolDebug==true)
				m_objFOWriter.println("<SOLUTIONSCOMPUTE>");
			//RMS Speed Calculation
			for(intSegNo=0;intSegNo<m_intReflectionsCount;intSegNo++)
			{
				fSegmentTime=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.TOTALCYCLETIME);
				// findVelocityRMS returns a squared RMS velocity, so weighting each by segment
				// time and taking the root of the time average gives the cycle RMS speed. Squares
				// of 100 for 1 s and 400 for 3 s give sqrt((100+1200)/4)=18.03. A zero total cycle
				// time yields NaN.
				fSumForSpeedRMS+=(findVelocityRMS(m_finalReflections.items(intSegNo))*fSegmentTime);
				fTotalCycleTime+=fSegmentTime;
			}		
			fRMSSpeed=(float)Math.Sqrt(fSumForSpeedRMS/fTotalCycleTime);
			m_fltTotRMSSpeed=fRMSSpeed;
			//
			//while solving for all motor/drive solutions
			//
			for(temp=0;temp<intSolutionVectorSize;temp++)
			{
				strConstant="";
				// Motors with a brake use the braked rotor inertia; strConstant only labels the
				// debug output.
				if(hasBrake()==true) 
				{
					fTot_MtrInertia=((SystemSizingSolution)m_vecSolutionList[temp]).getSIValue("MOTOR_INERTIA_BRAKE");
					strConstant="MOTORINERTIAWITHBRAKE";
				}
				else
				{
					fTot_MtrInertia=((SystemSizingSolution)m_vecSolutionList[temp]).getSIValue("MOTOR_INERTIA");
					strConstant="MOTORINERTIAWITHOUTBRAKE";
				}
				//Debuggin
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("<COMPUTE>");
					m_objFOWriter.println("<SOLUTIONMOTOR name=\"MOTORNAME\">"+((MotorSolution)m_vecSolutionList[temp]).getStringValue("MOTORMODEL")+"</SOLUTIONMOTOR>");
					m_objFOWriter.println("<SOLUTIONDRIVE name=\"DRIVENAME\">"+((MotorSolution)m_vecSolutionList[temp]).getStringValue("DRIVEMODEL")+"</SOLUTIONDRIVE>");
					m_objFOWriter.println("<SOLUTIONMOTORINERTIA name=\""+strConstant+"\">"+fTot_MtrInertia+"</SOLUTIONMOTORINERTIA>");
					m_objFOWriter.println("<REFLECTIONCOMPUTE>");
				}
				//Loops TotalSegments
				fTotalDSpeedTime=0;
				// Per-solution accumulators restart here, because each solution is evaluated over
				// the same segments from scratch.
				fTotalTime=0;
				m_fltPeakTorque=0;
				fCalculatedPeakTorque=0;
				fCalculatedRMSTorque=0;
				m_fltMaxVelocity=0;
				fVelocity=0;
				fInertiaTot=0;
				fRMSDSpeedQuad=0;

				for(intSegNo=0;intSegNo<m_intReflectionsCount;intSegNo++)
				{
					//
					fInertia=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.REFLECTIONINERTIA)+fTot_MtrInertia;
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<REFLECTIONPARAM>");
						m_objFOWriter.println("<CALCFINAL name=\"REFLECTIONINERTIA\">"+m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.REFLECTIONINERTIA)+"</CALCFINAL>");
						m_objFOWriter.println("<CALCFINAL name=\"TOTALINERTIA\">"+fInertia+"</CALCFINAL>");
					}
					// Total inertia (reflection plus motor) only feeds fInertiaTot and the debug
					// output. The torque lines below multiply motor inertia alone by the
					// acceleration.
					fInertiaTot=(fInertia>fInertiaTot)?fInertia:fInertiaTot;					
					//Calculation of Peak Torque & vel and RMS Torque && RMS Speed
					fJp=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.OSPLUSUCOVER200);
					// Jp is the segment's OSPLUSUCOVER200 value divided by 200. A value of 50
					// gives Jp=0.25, a peak factor of 1/0.75=1.333 and an RMS factor of
					// 1.333*sqrt(2/3)=1.089. At Jp=0.75 the RMS factor reaches 0.
					fJp/=200;
					fPeakFactor=1f/(1f-fJp);
					fRMSFactor=1f/(1f-fJp)*(float)Math.Sqrt((3f-4f*fJp)/3f);

					//Peak and RMS torques including the external torques
					fParameter=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKACCELERATION);
					fPeakExternalTorque=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKEXTERNALTORQUE);
					// Peak torque adds the motor's own inertia torque to the segment's peak
					// external torque. That inertia torque is inertia times peak acceleration
					// times the peak factor: inertia 0.001, acceleration 1000 and factor 1.333 add
					// 1.333.
					fInertiaTorque=fTot_MtrInertia*m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKACCELERATION)*fPeakFactor;
					fCalculatedPeakTorque=fInertiaTorque+fPeakExternalTorque;

					fRMSExternalTorque=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.RMSEXTERNALTORQUE);
					// RMS torque scales the same peak acceleration by the RMS factor instead, then
					// adds the segment's RMS external torque.
					fInertiaTorque=fTot_MtrInertia*m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKACCELERATION)*fRMSFactor;
					fCalculatedRMSTorque=fInertiaTorque+fRMSExternalTorque;
					
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<CALCFINAL name=\"ACCELERATION\">"+m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKACCELERATION)+"</CALCFINAL>");
						m_objFOWriter.println("<CALCFINAL name=\"PEAKTOTALTORQUE\">"+fCalculatedPeakTorque+"</CALCFINAL>");						
						m_objFOWriter.println("<CALCFINAL name=\"RMSTOTALTORQUE\">"+fCalculatedRMSTorque+"</CALCFINAL>");
					}
					
					// Squares weighted by segment time build two RMS sums: one for total torque,
					// and one for external torque alone that becomes PreMotorContTorque.
					fTotalDSpeedTime+=fCalculatedRMSTorque*fCalculatedRMSTorque*m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.TOTALCYCLETIME);
					fRMSDSpeedQuad+=fRMSExternalTorque*fRMSExternalTorque*m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.TOTALCYCLETIME);

					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<CALCFINAL name=\"RMSTORQUE\">"+fTotalDSpeedTime+"</CALCFINAL>");
					}
					fTotalTime+=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.TOTALCYCLETIME);
					// The segment's velocity is whichever of its positive and negative velocities
					// has the larger magnitude; a tie takes the positive one.
					if(Math.Abs(m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.POSVELOCITY))<Math.Abs(m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.NEGVELOCITY)))
						fVelocity=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.NEGVELOCITY);
					else
						fVelocity=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.POSVELOCITY);
					// Peak torque keeps the largest magnitude over all segments, and
					// m_fltPeakVelocity records that segment's speed. m_fltMaxVelocity separately
					// tracks the fastest segment.
					if(Math.Abs(m_fltPeakTorque)<Math.Abs(fCalculatedPeakTorque))
					{
						m_fltPeakTorque=Math.Abs(fCalculatedPeakTorque);
						m_fltPeakVelocity=Math.Abs(fVelocity);
					}
					if(Math.Abs(m_fltMaxVelocity)<Math.Abs(fVelocity))
						m_fltMaxVelocity=Math.Abs(fVelocity);

					fReflectionInertia=m_finalReflections.items(intSegNo).getSIValue((int)ReflectionParameters.ALLPARAMS.REFLECTIONINERTIA);
					// The same value results for every solution, since it depends only on the
					// segments.
					if(m_fSysInertia<fReflectionInertia)
					{
						m_fSysInertia=fReflectionInertia;
					}
					if(m_boolDebug==true)
						m_objFOWriter.println("</REFLECTIONPARAM>");
					
				}//End Of Number Of Segments
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("</REFLECTIONCOMPUTE>");
					m_objFOWriter.println("<REFLECTIONPARAM name=\"MAXINERTIAFORALLSEGMENTS\">"+fInertiaTot+"</REFLECTIONPARAM>");
				}
				// Cycle RMS torque: 2 N·m for 1 s and 4 N·m for 3 s give sqrt((4+48)/4)=3.61.
				m_fltReqRMS=(float)Math.Sqrt(fTotalDSpeedTime/fTotalTime);
				m_PreMotorContTorque=(float)Math.Sqrt(fRMSDSpeedQuad/fTotalTime);
				// The peak point is placed at the fastest segment's speed, not at the speed of the
				// peak-torque segment.
				m_fltPeakSpeed=m_fltMaxVelocity;//This statement is included due to application reasons
				strMotor=((MotorSolution)m_vecSolutionList[temp]).getStringValue("MOTORMODEL");
				strDrive=((MotorSolution)m_vecSolutionList[temp]).getStringValue("DRIVEMODEL");
				fltSystemVoltage=((MotorSolution)m_vecSolutionList[temp]).getFloatValue("SYS_VOLTAGE");

				//Setting the Peak Point in the Solution
				objPeakPoint= new Point();
				// X is speed and Y is torque; validateForTSCurve reads a curve at the point's X.
				objPeakPoint.setXYValues(m_fltPeakSpeed,m_fltPeakTorque*SafetyFactorTorque);
				((SystemSizingSolution)m_vecSolutionList[temp]).PeakPoint=objPeakPoint;
				//Setting the Continuous Point in the Solution
				objContPoint= new Point();
				objContPoint.setXYValues(m_fltTotRMSSpeed,m_fltReqRMS*SafetyFactorMaxVelocity);
				((SystemSizingSolution)m_vecSolutionList[temp]).ContinuousPoint = objContPoint;
		
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("<REFLECTIONPARAM name=\"REQUIREDRMSTORQUE\">"+m_fltReqRMS+"</REFLECTIONPARAM>");
					m_objFOWriter.println("<REFLECTIONPARAM name=\"RMSVELOCITYFORALLSEGMENTS\">"+m_fltTotRMSSpeed+"</REFLECTIONPARAM>");
					m_objFOWriter.println("<REFLECTIONPARAM name=\"MAXVELOCITYOFALLSEGMENTS\">"+m_fltPeakSpeed+"</REFLECTIONPARAM>");
					m_objFOWriter.println("</COMPUTE>");
				}
			}//End Of Loop for intSolutionVectorSize
			if(m_boolDebug==true)
				m_objFOWriter.println("</SOLUTIONSCOMPUTE>");

		}
	
		//
		//The function fetches Amplifier-External Shunt Combinations into a Hashtable with key as amp-id
		//
		protected virtual void loadAmplifierShuntCombinations()
		{
			// Rows must be ordered by AmplifierID, because groups are formed from runs of the same
			// id and stored when the id changes. An id appearing in two separate runs would have
			// its first group overwritten.
			string strSQL	= "SELECT  AmplifierID,  ShuntID,  ExternalShuntData.Partnumber,  Resistance,  ContPowerCapacity,  PeakPowerCapacity  from AllAmplifierExternalShuntCombinations order by AmplifierID";
			OleDbDataReader objRS=null;
			int	iTempAmpId=-1,iPrevAmpId=-1;			
			ShuntData[] objShuntData=null;
			ArrayList vecShunts=ArrayList.Synchronized(new ArrayList(10));
			//
			objRS=m_oDataAccess.getDataReader(strSQL);
			while(objRS.Read())
			{
				iTempAmpId		=objRS.GetInt32(0);
				//
				if(iTempAmpId!=iPrevAmpId)	// A new Amplifier ID is available
				{
					// On the first row iPrevAmpId is still -1, so an empty array is stored under
					// key -1 before the first real group begins.
					objShuntData=new ShuntData[vecShunts.Count];
					vecShunts.CopyTo(objShuntData);
					m_hashAmpShuntCombination[iPrevAmpId]=objShuntData;
					vecShunts=null;
					vecShunts=ArrayList.Synchronized(new ArrayList(10));

				}
				vecShunts.Add(getExternalShunt(objRS));
				iPrevAmpId		=iTempAmpId;
			}
			//
			objShuntData=new ShuntData[vecShunts.Count];
			vecShunts.CopyTo(objShuntData);
			m_hashAmpShuntCombination[iPrevAmpId]=objShuntData;
			vecShunts=null;
			//
			if(objRS!=null)
				objRS.Close();
		}

		private ShuntData getExternalShunt(OleDbDataReader rs)
		{
			ShuntData objShuntData;
			int iShuntId=rs.GetInt32(1);
			//get from hashtable
			//
			objShuntData=(ShuntData)m_hashExternalShunts[iShuntId];
			//
			if(objShuntData==null)
			{
				objShuntData=new ShuntData();
				objShuntData.setm_intType(2);	//external shunt
				objShuntData.setm_intShuntId(iShuntId);
				objShuntData.setm_strPartnumber(Convert.ToString(rs[2]));
				objShuntData.setm_fltResistance(Convert.ToSingle(rs[3]));
				objShuntData.setm_fltContPowerCapacity(Convert.ToSingle(rs[4]));
				objShuntData.setm_fltPeakPowerCapacity(Convert.ToSingle(rs[5]));
				//
				m_hashExternalShunts[iShuntId]=objShuntData;
			}
			return objShuntData;
		}
	
		protected virtual AmplifierData getAmplifierDataFromRS(OleDbDataReader objRs_MotorAmpCombination)
		{
			// Reads zero-based columns 12 to 21 of the solution row: column 12 is Capacitance and
			// 21 is AmplifierID. The inline numbers in fetchAllSolutions' SQL are one higher than
			// these indices.
			AmplifierData dataToFill= new AmplifierData();

			dataToFill.setm_fltCapacitance(Convert.ToSingle(objRs_MotorAmpCombination[12]));
			dataToFill.setm_intVoltageRating(objRs_MotorAmpCombination.GetInt32(13));
			dataToFill.setm_intVoltageSetting(objRs_MotorAmpCombination.GetInt32(14));
			dataToFill.setm_intVShuntOn(objRs_MotorAmpCombination.GetInt32(15));
			//
			int intAmpId;
			//
			ShuntData objShuntData = new ShuntData();
			objShuntData.setm_intType(1);	//internal shunt
			objShuntData.setm_fltContPowerCapacity(Convert.ToSingle(objRs_MotorAmpCombination[16]));
			objShuntData.setm_fltPeakPowerCapacity(Convert.ToSingle(objRs_MotorAmpCombination[17]));
			dataToFill.setm_objInternalShunt(objShuntData);
			//
			dataToFill.setm_fltContPowerLimit(Convert.ToSingle(objRs_MotorAmpCombination[18]));
			dataToFill.setm_fltPeakPowerLimit(Convert.ToSingle(objRs_MotorAmpCombination[19]));
			dataToFill.setm_fltMinShuntResistanceLimit(Convert.ToSingle(objRs_MotorAmpCombination[20]));
			intAmpId=objRs_MotorAmpCombination.GetInt32(21);
			// An amplifier with no external shunt combinations gets null here, since Hashtable
			// returns null for a missing key.
			dataToFill.setm_arrExternalShunts((ShuntData[])m_hashAmpShuntCombination[intAmpId]);
			return dataToFill;
		}
	
		//
		//Makes Filter Clause out of a string containing motor family e.g. "12$33$45$23" etc.
		//
		protected virtual string getMotorFilterClause(string filterString)
		{
			// Each $-separated id becomes one OR'd equality. "12$33" gives "(
			// (Pl_MotorFamily.MotorFamilyID=12) OR  (Pl_MotorFamily.MotorFamilyID=33) )". A
			// trailing $ leaves an empty last id, which toSqlId turns into NULL.
			string temp="";
			string MOTOR_FILTER_CHECK="$";
			while(filterString.IndexOf(MOTOR_FILTER_CHECK)!=-1)
			{
				//GET One of Filter String
				temp=temp+" (Pl_MotorFamily.MotorFamilyID="+
					toSqlId(filterString.Substring(0,filterString.IndexOf(MOTOR_FILTER_CHECK)))+
					") OR ";
				filterString=filterString.Substring(filterString.IndexOf(MOTOR_FILTER_CHECK)+
					MOTOR_FILTER_CHECK.Length);
			}
			// last time do not have $ as the seperator
			temp=temp+" (Pl_MotorFamily.MotorFamilyID="+toSqlId(filterString)+") ";

			return "("+temp+")";
		}

		//
		//Returns a numeric id as SQL text, or NULL when the value is not a number
		//
		private static string toSqlId(string value)
		{
			// Only text that parses as a 64-bit integer reaches the SQL, written back with
			// invariant formatting. Anything else becomes NULL, and an equality with NULL matches
			// no rows.
			long id;
			if(long.TryParse(value,out id))
				return id.ToString(System.Globalization.CultureInfo.InvariantCulture);
			return "NULL";
		}

		//
		//Gets all the Speed-Torque Data of Motors on the Basis of Viltage and Filter Conditions
		//By Using SIZING Specifications
		private void fetchAllSolutions()
		{
			int intSolutionCount=0;
			
			string strMotorName,strDriveName,sysVoltage;
			string strSQL	="";
			string strSQL_Speed = "";
			string strWhere = "";
			int inertiaConstantDefaultUnitID = 8;
			int torqueConstantDefaultUnitID = 1;
			int sysParamsDefaultUnitID=4;
			int torqueValuesDefaultUnitID = 3;
			OleDbDataReader objRsXMLData=null;
			OleDbDataReader objRsSpeedXMLData=null;

			//
			// Condition For setting up filter conditions
			//
			strMotorName	=m_objPref.getParameter("MOTOR_FILTER").StringValue;
			strDriveName	=m_objPref.getParameter("DRIVE_FILTER").StringValue;
			sysVoltage		=m_objPref.getParameter("VOLTAGE").StringValue;	//should be sv for sizing and pv for product set

			//
			//
			if(!(strMotorName.Equals("-999")&&strDriveName.Equals("-999")&&sysVoltage.Equals("-999")))
			{
				// -999 in a filter preference means no restriction. The WHERE clause is built only
				// when at least one of motor family, drive family or voltage is restricted, and
				// AND is inserted only after an earlier term.
				strWhere			=" WHERE ";
				if(!strMotorName.Equals("-999"))
				{
					strWhere		+=getMotorFilterClause(strMotorName);
				}
				//
				if(!strDriveName.Equals("-999"))
				{
					if(!strMotorName.Equals("-999"))
						strWhere		+=" AND ";
					strWhere	+=" Pl_AmplifierFamily.AmplifierFamilyID="+toSqlId(strDriveName);
				}
				// Code for selecting the voltage
				if(!sysVoltage.Equals("-999")) 	// Voltage is available 
				{
					// Voltage ids 1 and 3 also admit id 2, and ids 4 and 6 also admit id 5; any
					// other id must match exactly.
					if(!strMotorName.Equals("-999")|!strDriveName.Equals("-999"))
						strWhere	+=" AND ";
					// Check if voltage rating is 115AC (1) or 115 DC (3)
					if(sysVoltage.Equals("1")|sysVoltage.Equals("3"))
						strWhere	+=" ((TorqueSpeedData.VoltageID="+toSqlId(sysVoltage)+") OR (TorqueSpeedData.VoltageID=2)) ";
					// Check if voltage rating is 230AC (4) or 230 DC (6)
					else if(sysVoltage.Equals("4")|sysVoltage.Equals("6"))
						strWhere	+=" ((TorqueSpeedData.VoltageID="+toSqlId(sysVoltage)+") OR (TorqueSpeedData.VoltageID=5)) ";
					else
						strWhere	+=" TorqueSpeedData.VoltageID="+toSqlId(sysVoltage);
				}		
			}
		
			// The load type chooses between the AllSolutions and AllSolutions_RI tables and their
			// curve tables; the _RI query adds column 25, the rotary indexer name. Both the
			// solution and curve queries get the same WHERE clause.
			if(NordaZaTemplate.m_strAppLoadType==NordaZaTemplate.SIZINGLOAD)
			{
				//SIZING LOAD
				strSQL	="SELECT  MotorModel, AmplifierModel, AMPLIFIERMOTORCOMBID, [Rotor Inertia], [Rotor Inertia With Break], [Maximum Speed], Text, ContStallTorque, PeakStallTorque, RatedSpeedAtVoltage, SearchPriority, "+	//11	
					" MotorVoltageRating, "+	//12
					" Capacitance, "+	//13
					" DriveVoltageRating, "+	//14
					" VoltageSetting, "+	//15
					" VShuntON, "+		//16
					" IntShuntContPowerCapacity, "+	//17
					" IntShuntPeakPowerCapacity, "+	//18
					" ExtShuntContPowerLimit, "+		//19
					" ExtShuntPeakPowerLimit, "+	//20
					" MinShuntResistanceLimit, "+	//21
					" AmplifierID, "+		//22
					" Value, AmplifierFamilyID, DeratingWithBrakes FROM AllSolutions "+strWhere;
				
				strSQL_Speed = "SELECT  AMPLIFIERMOTORCOMBID, PointNo, Torque, Speed, CURVETYPE  FROM solutionTSCurve "+strWhere;				
			}
			else if(NordaZaTemplate.m_strAppLoadType==NordaZaTemplate.PRODUCTSETLOAD)
			{
				strSQL	="SELECT  MotorModel, AmplifierModel, AMPLIFIERMOTORCOMBID, [Rotor Inertia], [Rotor Inertia With Break], [Maximum Speed], Text, ContStallTorque, PeakStallTorque, RatedSpeedAtVoltage, SearchPriority, "+	//11	
					" MotorVoltageRating, "+	//12
					" Capacitance, "+	//13
					" DriveVoltageRating, "+	//14
					" VoltageSetting, "+	//15
					" VShuntON, "+		//16
					" IntShuntContPowerCapacity, "+	//17
					" IntShuntPeakPowerCapacity, "+	//18
					" ExtShuntContPowerLimit, "+		//19
					" ExtShuntPeakPowerLimit, "+	//20
					" MinShuntResistanceLimit, "+	//21
					" AmplifierID, "+		//22
					" Value, AmplifierFamilyID, DeratingWithBrakes, Pl_RotaryIndexer.Name FROM AllSolutions_RI "+strWhere;

				strSQL_Speed = "SELECT  AMPLIFIERMOTORCOMBID, PointNo, Torque, Speed, CURVETYPE  FROM solutionTSCurve_RI "+strWhere;				
			}

			// Both readers stay open together through the loop and are closed only after it.
			objRsXMLData=m_oDataAccess.getDataReader(strSQL);
			objRsSpeedXMLData=m_oDataAccess.getDataReader(strSQL_Speed);

			string motorName="",drvName="";
			string strRotaryPN = "";
			float inertiaValue=0,inertiaValueBrake=0;
			int solutionIndex=0;
			//
			while(objRsXMLData.Read())
			{
				m_objSolution=new SystemSizingSolution();
				// RuntimeRank counts every row read, including rows skipped below, so ranks can
				// have gaps.
				m_objSolution.RuntimeRank=solutionIndex++;
				motorName=Convert.ToString(objRsXMLData[0]);
				drvName=Convert.ToString(objRsXMLData[1]);
				intSolutionCount=objRsXMLData.GetInt32(2);
				try
				{
					// Column 25 exists only in the _RI query. For a sizing load this read throws,
					// and the empty catch leaves ROTARY_INDEXER_PN unset.
					strRotaryPN = Convert.ToString(objRsXMLData[25]);
					//
					// Setting the Rotary PN in solution
					//
					m_objSolution.setStringValue("ROTARY_INDEXER_PN",strRotaryPN,UnitSelection.getDefaultUnitID(UnitType.OTHER));
					//
				}
				catch(Exception ex){}
				
				// Both curves of a combination are given the same open speed reader and the
				// combination id from column 2. They are built before the brake check, so rows
				// later skipped still have their curves built.
				SystemSizingCurve objCurve = null;
				//STEP : Likewise where filling peak curve points, now data will be filled as combination of both curve types
				// M_A_ID, continous or peak
				//For Continous Curve
				
					objCurve = new SystemSizingCurve(intSolutionCount,"CONTINUOUS");
					objCurve.setDataSource(objRsSpeedXMLData);
					//Fetches the Speed Torque Points for the Given Combinations
					objCurve.SetPoints();
					//Add the continous curve
					m_objSolution.ContinuousCurve = objCurve;
					objCurve = null;

				//For Peak Curve				
					objCurve = new SystemSizingCurve(intSolutionCount,"PEAK");
					objCurve.setDataSource(objRsSpeedXMLData);
					//Fetches the Speed Torque Points for the Given Combinations
					objCurve.SetPoints();
					//Add the peak curve
					m_objSolution.PeakCurve = objCurve;
					objCurve = null;

				
				//To remove soluions which don't take Brake into Account (versions earlier to V3.0)
				inertiaValue=Convert.ToSingle(objRsXMLData[3]);
				inertiaValueBrake=Convert.ToSingle(objRsXMLData[4]);
				// -1 in the braked-inertia column marks a combination without braked data. When a
				// brake is requested, such rows are left out of the list entirely rather than
				// rejected.
				if(hasBrake()==true && inertiaValueBrake==-1)
				{
					continue;
				}
				else
				{
					m_objSolution.setStringValue("MOTORMODEL",motorName,UnitSelection.getDefaultUnitID(UnitType.OTHER));
					m_objSolution.setStringValue("DRIVEMODEL",drvName,UnitSelection.getDefaultUnitID(UnitType.OTHER));
					m_objSolution.setFloatValue("MOTOR_INERTIA",(float)inertiaValue,inertiaConstantDefaultUnitID);
					m_objSolution.setFloatValue("MOTOR_INERTIA_BRAKE",inertiaValueBrake,inertiaConstantDefaultUnitID);
					//
					m_objSolution.setStringValue("SYS_VOLTAGE",Convert.ToString(objRsXMLData[6]),torqueConstantDefaultUnitID);
					// SYS_VOLTAGE is first set as text from column 6, then as a float from column
					// 22 (Value); calculateFinalReflections reads it back with getFloatValue.
					float drvVoltageRating = Convert.ToSingle(objRsXMLData[22]);
					m_objSolution.setFloatValue("SYS_VOLTAGE",drvVoltageRating,torqueConstantDefaultUnitID);
					m_objSolution.setFloatValue("CONTINUOUS_TORQUE",Convert.ToSingle(objRsXMLData[7]),torqueValuesDefaultUnitID);
					//
					m_objSolution.setFloatValue("PEAK_TORQUE",Convert.ToSingle(objRsXMLData[8]),torqueValuesDefaultUnitID);
					// RATED_SPEED (column 9) is the limit both speed checks in doOptimumValidation
					// compare against. SYSTEM_RANK (column 10) is the primary key of the rank
					// ordering.
					m_objSolution.setFloatValue("RATED_SPEED",Convert.ToSingle(objRsXMLData[9]),sysParamsDefaultUnitID);
					m_objSolution.setFloatValue("SYSTEM_RANK",Convert.ToSingle(objRsXMLData[10]),UnitSelection.getDefaultUnitID(UnitType.OTHER));
					//
					m_objSolution.setFloatValue("MOTOR_VOLTAGERATING",Convert.ToSingle(objRsXMLData[11]),UnitSelection.getDefaultUnitID(UnitType.OTHER));
					m_objSolution.setFloatValue("AMPLIFIER_FAMILY_ID",Convert.ToSingle(objRsXMLData[23]),UnitSelection.getDefaultUnitID(UnitType.OTHER));
					m_objSolution.setFloatValue("DERATING_FACTOR_BRAKE",Convert.ToSingle(objRsXMLData[24]),torqueValuesDefaultUnitID);
					//Voltage shunt reading
					//
					AmplifierData objAmplifierData= getAmplifierDataFromRS(objRsXMLData);
					m_objSolution.AmplifierData=objAmplifierData;
					//
					m_vecSolutionList.Add(m_objSolution);
				}
				//
			}//End of While

			int iCount=m_vecSolutionList.Count;
			//
			objRsXMLData.Close();
			objRsSpeedXMLData.Close();
			objRsSpeedXMLData = null;
			objRsXMLData=null;
		}
			
			
		//
		// This will do the final validations, and orders all solutions in m_objFinalFilter
		// by their system rank and motor inertia
		//
		private void doOptimumValidation()
		{
			// Tests each solution's computed points against its curves and the preference margins.
			// It marks each solution accepted (1) or rejected (2), builds the accepted-index
			// mapping, orders m_objFinalFilter by rank, then sorts the list by the preferred field
			// and order. The margin texts are parsed with Single.Parse, so non-numeric text throws
			// FormatException; the ratio value is also what SmallestSelInertiaRatio returns.
			string strMinPeakTq=m_objPref.getParameter("SAFEMARG_PEAK_TORQUE").StringValue;
			string strMinContTq=m_objPref.getParameter("SAFEMARG_CONT_TORQUE").StringValue;
			string strMinInertiaRatio=m_objPref.getParameter("SAFEMARG_RATIO").StringValue;
			string strMinSpeed=m_objPref.getParameter("SAFEMARG_SPEED").StringValue;
			//

			Curve objContCurve;
			Curve objPeakCurve;

			Point pointForValidation;
			//Settings for which validations will pass or fail
			bool peakTorqueValid=false;
			bool rmsTorqueValid=false;
			bool speedValid=false;
			bool inertiaRatioValid=false;
			bool velocityValid=false;

			string strMotor,strDrive;
			string strRedValue;
			float fltAvailValue;
			float fltRequiredValue;
			float fltCurrSafetyMargin;
			float fltMinSafetyMargin;
			int	intSelectedCount=0;
			float fltMaxAvailableVelocity;
			//
			m_fInertia=(float)Single.Parse(strMinInertiaRatio);
			//
			if(m_objSolution==null)
				throw new SizingException("The Motor amplifier combination does not exist.");
			//Peak curve related
			objContCurve=new Curve();
			objPeakCurve=new Curve();
			pointForValidation=new Point();
			peakTorqueValid=false;
			rmsTorqueValid=false;
			speedValid=false;
			inertiaRatioValid=false;
			velocityValid=false;
 

			//Makes the Debugging statement
			if(m_boolDebug==true)
				m_objFOWriter.println("<VALIDATIONS>");
			//loop for all the Solutions
			for(int i=0;i<m_vecSolutionList.Count;i++)
			{
				//	
				strMotor=((MotorSolution)m_vecSolutionList[i]).getStringValue("MOTORMODEL");
				strDrive=((MotorSolution)m_vecSolutionList[i]).getStringValue("DRIVEMODEL");
				objPeakCurve=((SystemSizingSolution)m_vecSolutionList[i]).PeakCurve;
				//
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("<VALIDATION>");
					m_objFOWriter.println("<SOLN name=\"MOTORMODEL\">");
					m_objFOWriter.println(strMotor);
					m_objFOWriter.println("</SOLN>");
					m_objFOWriter.println("<SOLN name=\"DRIVEMODEL\">");
					m_objFOWriter.println(strDrive);
					m_objFOWriter.println("</SOLN>");
				}
				//Makes the Calculated Point
				pointForValidation.setXYValues(((MotorSolution)m_vecSolutionList[i]).PeakPoint.YValue*SafetyFactorTorque,m_fltPeakSpeed);
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("<CURVES>");
					m_objFOWriter.println("<PEAKCURVE>");
				}
				// Available peak torque is the peak curve read at the peak point's speed. A curve
				// with no points leaves AvailablePeakPoint unassigned by this run.
				if(objPeakCurve.NoOfPoints>0)
				{
					fltAvailValue=validateForTSCurve(objPeakCurve,((MotorSolution)m_vecSolutionList[i]).PeakPoint);
					Point availPoint= new Point();
					availPoint.setXYValues(((MotorSolution)m_vecSolutionList[i]).PeakPoint.XValue,fltAvailValue);
					((SystemSizingSolution)m_vecSolutionList[i]).AvailablePeakPoint=availPoint;
					if(m_boolDebug==true)
					{
						// Curve points are numbered from 1.
						for(int j=1;j<=objPeakCurve.NoOfPoints;j++)
						{
							m_objFOWriter.println("<POINT>");
							m_objFOWriter.println("("+objPeakCurve.getPoint(j).XValue+","+objPeakCurve.getPoint(j).YValue+")");
							m_objFOWriter.println("</POINT>");
						}
					}
				}
				else
				{
					if(m_boolDebug==true)
						m_objFOWriter.println("NIL");
				}
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("</PEAKCURVE>");
					m_objFOWriter.println("<CONTINUOUSCURVE>");
				}

				//For Continuous Curve
				objContCurve=((SystemSizingSolution)m_vecSolutionList[i]).ContinuousCurve;
				if(objContCurve.NoOfPoints>0)
				{
					fltAvailValue=validateForTSCurve(objContCurve,((MotorSolution)m_vecSolutionList[i]).ContinuousPoint);
					Point availPoint= new Point();
					availPoint.setXYValues(((MotorSolution)m_vecSolutionList[i]).ContinuousPoint.XValue,fltAvailValue);
					((SystemSizingSolution)m_vecSolutionList[i]).AvailableContinuousPoint=availPoint;
					if(m_boolDebug==true)
					{
						for(int j=1;j<=objContCurve.NoOfPoints;j++)
						{
							m_objFOWriter.println("<POINT>");
							m_objFOWriter.println("("+objContCurve.getPoint(j).XValue+","+objContCurve.getPoint(j).YValue+")");
							m_objFOWriter.println("</POINT>");
						}
					}
				}
				else
				{
					if(m_boolDebug==true)
						m_objFOWriter.println("NIL");
				}

				//
				//Set Curves tag
				//
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("</CONTINUOUSCURVE>");
					m_objFOWriter.println("</CURVES>");
					m_objFOWriter.println("<POINTS>");
					//
					m_objFOWriter.println("<PEAKPOINT>");
					//
					m_objFOWriter.println("("+(((MotorSolution)m_vecSolutionList[i]).PeakPoint.XValue)+","+(((MotorSolution)m_vecSolutionList[i]).PeakPoint.YValue)+")");
					//
					m_objFOWriter.println("</PEAKPOINT>");
					//
					m_objFOWriter.println("<CONTINUOUSPOINT>");
					//
					m_objFOWriter.println("("+(((MotorSolution)m_vecSolutionList[i]).ContinuousPoint.XValue)+","+(((MotorSolution)m_vecSolutionList[i]).ContinuousPoint.YValue)+")");
					//
					m_objFOWriter.println("</CONTINUOUSPOINT>");
					//
					m_objFOWriter.println("<AVAILABLEPEAKPOINT>");
					//
					m_objFOWriter.println("("+(((SystemSizingSolution)m_vecSolutionList[i]).AvailablePeakPoint.XValue)+","+(((SystemSizingSolution)m_vecSolutionList[i]).AvailablePeakPoint.YValue)+")");
					//
					m_objFOWriter.println("</AVAILABLEPEAKPOINT>");
					//
					m_objFOWriter.println("<AVAILABLECONTINUOUSPOINT>");
					//
					m_objFOWriter.println("("+(((SystemSizingSolution)m_vecSolutionList[i]).AvailableContinuousPoint.XValue)+","+(((SystemSizingSolution)m_vecSolutionList[i]).AvailableContinuousPoint.YValue)+")");
					//
					m_objFOWriter.println("</AVAILABLECONTINUOUSPOINT>");
					//
					m_objFOWriter.println("</POINTS>");
					m_objFOWriter.println("<ACTUALVALIDATION>");
				}
				//For PeakTorque MinSafteyMargin

				fltRequiredValue=0;				
				fltAvailValue=0;
				fltMinSafetyMargin=0;
				SystemSizingSolution solutionObj=(SystemSizingSolution)m_vecSolutionList[i];
				fltRequiredValue=solutionObj.MinimumPeakTorque;
				fltAvailValue=solutionObj.AvailablePeakPoint.YValue;
				fltMinSafetyMargin=(float)Single.Parse(strMinPeakTq);
				strRedValue="";
				//
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("<SAFETYMARGIN>");
					
				}
				//
				if(fltAvailValue>0)
				{
					// The margin is the percentage of available torque left over: available 10 and
					// required 7 give 30, which passes a minimum of 20. An available value of zero
					// or below, including the -1 returned when the speed lies outside the curve,
					// fails without dividing.
					if(((fltAvailValue-fltRequiredValue)/fltAvailValue)*100>fltMinSafetyMargin)
					{
						peakTorqueValid=true;
						if(m_boolDebug==true)
						{
							m_objFOWriter.println("<PEAKTORQUEVALIDATION>");
							m_objFOWriter.println("PEAKTORQUEVALID");
							m_objFOWriter.println("</PEAKTORQUEVALIDATION>");
						}
						//
					}
					else
					if(((fltAvailValue-fltRequiredValue)/fltAvailValue)*100<fltMinSafetyMargin)
					{
						strRedValue+="#PEAKTORQUE#";
						if(m_boolDebug==true)
						{
							m_objFOWriter.println("<PEAKTORQUEVALIDATION>");
							m_objFOWriter.println("PEAKTORQUEINVALID");
							m_objFOWriter.println("</PEAKTORQUEVALIDATION>");
						}
					}
				}
				else
					strRedValue+="#PEAKTORQUE#";

				//For RMS Torque MinSaftey Margin

				fltRequiredValue=solutionObj.RMSTorque;
				fltAvailValue=solutionObj.AvailableContinuousPoint.YValue;
				fltMinSafetyMargin=(float)Single.Parse(strMinContTq);
				//
				if(fltAvailValue>0)
				{
					// RMS torque uses the same margin rule against the continuous curve. Any
					// margin not above the minimum, equality included, adds #RMSTORQUE#.
					if(((fltAvailValue-fltRequiredValue)/fltAvailValue)*100>fltMinSafetyMargin)
					{
						rmsTorqueValid=true;
						if(m_boolDebug==true)
						{
							m_objFOWriter.println("<RMSTORQUEVALIDATION>");
							m_objFOWriter.println("RMSTORQUEVALID");
							m_objFOWriter.println("</RMSTORQUEVALIDATION>");
						}
						//
					}
					else
					{
						strRedValue+="#RMSTORQUE#";
						if(m_boolDebug==true)
						{
							m_objFOWriter.println("<RMSTORQUEVALIDATION>");
							m_objFOWriter.println("RMSTORQUEINVALID");
							m_objFOWriter.println("</RMSTORQUEVALIDATION>");
						}
						//
					}
				}
				else
					strRedValue+="#RMSTORQUE#";

				//For Speed MinSaftey Margin

				fltRequiredValue=solutionObj.MaxSpeed;
				fltAvailValue=solutionObj.getSIValue("RATED_SPEED");
				fltMinSafetyMargin=(float)Single.Parse(strMinSpeed);
				//
				if(((fltAvailValue-fltRequiredValue)/fltAvailValue)*100>fltMinSafetyMargin)
				{
					speedValid=true;
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<SPEEDVALIDATION>");
						m_objFOWriter.println("SPEEDVALID");
						m_objFOWriter.println("</SPEEDVALIDATION>");
					}
					//
				}
				else
				{
					strRedValue+="#SPEED#";
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<SPEEDVALIDATION>");
						m_objFOWriter.println("SPEEDINVALID");
						m_objFOWriter.println("</SPEEDVALIDATION>");
					}
				}
				//

				//For InertiaRatio MinSaftey Margin

				fltRequiredValue=SystemInertia;
				// The inertia compared matches the one used in calculateFinalReflections: braked
				// inertia when the preference asks for a brake.
				if(hasBrake()==true) 
					fltAvailValue=solutionObj.getSIValue("MOTOR_INERTIA_BRAKE");
				else
					fltAvailValue=solutionObj.getSIValue("MOTOR_INERTIA");
				// The preference acts as an upper bound on the load-to-motor inertia ratio. System
				// inertia 0.02 over motor inertia 0.004 gives 5, which passes a limit of 10;
				// equality fails.
				fltMinSafetyMargin=(float)Single.Parse(strMinInertiaRatio);
				//
				if(fltMinSafetyMargin>fltRequiredValue/fltAvailValue)
				{
					inertiaRatioValid=true;
					
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<INERTIAVALIDATION>");
						m_objFOWriter.println("INERTIAVALID");
						m_objFOWriter.println("</INERTIAVALIDATION>");
					}
					//
				}
				else
				{
					strRedValue+="#INERTIA#";
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<INERTIAVALIDATION>");
						m_objFOWriter.println("INERTIAINVALID");
						m_objFOWriter.println("</INERTIAVALIDATION>");
					}
				}
				//
				//For Velocity MinSaftey Margin

				fltCurrSafetyMargin=m_fltMaxVelocity*SafetyFactorMaxVelocity;
				fltMaxAvailableVelocity=((MotorSolution)m_vecSolutionList[i]).getSIValue("RATED_SPEED");
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("</SAFETYMARGIN>");
					
				}
				//
				if(fltCurrSafetyMargin<fltMaxAvailableVelocity)
				{
					velocityValid=true;
					
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<VELOCITYVALIDATION>");
						m_objFOWriter.println("VELOCITYVALID");
						m_objFOWriter.println("</VELOCITYVALIDATION>");
					}
					//
				}
				else
				{
					strRedValue+="#VELOCITY#";
					if(m_boolDebug==true)
					{
						m_objFOWriter.println("<VELOCITYVALIDATION>");
						m_objFOWriter.println("VELOCITYINVALID");
						m_objFOWriter.println("</VELOCITYVALIDATION>");
					}
				}
				//
				if(m_boolDebug==true)
					m_objFOWriter.println("<STATUS>");
				//
				if(peakTorqueValid && rmsTorqueValid && speedValid && inertiaRatioValid && velocityValid)
				{
					((SystemSizingSolution)m_vecSolutionList[i]).SelectedStatus=1;	//accepted
					// All five checks must pass. Accepted solutions get consecutive keys in the
					// mapping, in list order, until sort rebuilds it.
					intSelectedCount++;
					m_HashValidSolutionIndexMapping[m_HashValidSolutionIndexMapping.Count]=i;
					//
					if(m_boolDebug==true)
						m_objFOWriter.println("ACCEPT");
					//
				}
				else
				{
					// Failure markers accumulate in check order; failing RMS torque and inertia
					// gives #RMSTORQUE##INERTIA#.
					solutionObj.ParameterFailed=strRedValue;
					((SystemSizingSolution)m_vecSolutionList[i]).SelectedStatus=2;	//rejected
					if(m_boolDebug==true)
						m_objFOWriter.println("REJECT");
					//
				}
				//
				if(m_boolDebug==true)
				{
					m_objFOWriter.println("</STATUS>");
					m_objFOWriter.println("</ACTUALVALIDATION>");
					//
					m_objFOWriter.println("</VALIDATION>");
				}
				//
				peakTorqueValid=false;
				rmsTorqueValid=false;
				speedValid=false;
				inertiaRatioValid=false;
				velocityValid=false;
			}
			m_intSelectedCount=intSelectedCount;
			if(m_boolDebug==true)
				m_objFOWriter.println("</VALIDATIONS>");
			//
			//Adding solutions in the system rank and inertia order
			//
			if(m_vecSolutionList.Count>0)
			{
				// Insertion ordering places each solution before the first entry with a higher
				// SYSTEM_RANK, or with the same rank and a smaller motor inertia. Ranks therefore
				// ascend and, within a rank, inertia descends. Ranks 2, 1, 2 with inertias 3, 5, 4
				// end as (1,5), (2,4), (2,3).
				float valueInertiaRatio=0;
				float minContInertiaRatio=0;
				float minVelocity=0,currVelocity=0;
				//
				m_objFinalFilter.Add(m_vecSolutionList[0]);
				//

				if(hasBrake()==true)
					valueInertiaRatio=((SystemSizingSolution)m_objFinalFilter[0]).getSIValue("MOTOR_INERTIA_BRAKE");
				else
					valueInertiaRatio=((SystemSizingSolution)m_objFinalFilter[0]).getSIValue("MOTOR_INERTIA");
				// InertiaRatio is system inertia over motor inertia: 0.02/0.004 gives 5.
				float fltValue=(float)m_fSysInertia/valueInertiaRatio;
				((MotorSolution)m_objFinalFilter[0]).InertiaRatio=fltValue;
				//
				for(int n=1;n<m_vecSolutionList.Count;n++)
				{
					currVelocity=((MotorSolution)m_vecSolutionList[n]).getFloatValue("SYSTEM_RANK");
					//
					if(hasBrake()==true)
						valueInertiaRatio=((MotorSolution)m_vecSolutionList[n]).getFloatValue("MOTOR_INERTIA_BRAKE");
					else
						valueInertiaRatio=((MotorSolution)m_vecSolutionList[n]).getFloatValue("MOTOR_INERTIA");
					//
					int temp1;
					for(temp1=0;temp1<m_objFinalFilter.Count;temp1++)
					{
						minVelocity=((MotorSolution)m_objFinalFilter[temp1]).getFloatValue("SYSTEM_RANK");
						//
						if(hasBrake()==true)
							minContInertiaRatio=((MotorSolution)m_objFinalFilter[temp1]).getFloatValue("MOTOR_INERTIA_BRAKE");
						else
							minContInertiaRatio=((MotorSolution)m_objFinalFilter[temp1]).getFloatValue("MOTOR_INERTIA");
						//
						
						if(minVelocity>currVelocity)
						{						
							break;
						}
						else if(minVelocity==currVelocity)
						{
							if(minContInertiaRatio<valueInertiaRatio)
								break;
						}
					}
					m_objFinalFilter.Insert(temp1,m_vecSolutionList[n]);
					if(hasBrake()==true)
						valueInertiaRatio=((SystemSizingSolution)m_objFinalFilter[temp1]).getSIValue("MOTOR_INERTIA_BRAKE");
					else
						valueInertiaRatio=((SystemSizingSolution)m_objFinalFilter[temp1]).getSIValue("MOTOR_INERTIA");
					fltValue=(float)m_fSysInertia/valueInertiaRatio;
					((MotorSolution)m_objFinalFilter[temp1]).InertiaRatio=fltValue;

				}
			}
			// The final order of m_vecSolutionList comes from this sort, which also rebuilds the
			// accepted-index mapping built above.
			sort((int)m_objPref.getParameter("RESULTS_SORTFIELD").FloatValue,(int)m_objPref.getParameter("RESULTS_SORTORDER").FloatValue);
		}

		/// <summary>
		/// Reads a curve by linear interpolation at the point's X value. Walking from point 1 with
		/// (0,0) as the starting previous point, it stops at the first point whose X equals a
		/// nonzero query, or the first pair whose X values strictly bracket it. With (0,10),
		/// (1000,8), (2000,5), X=1500 gives 8+(5-8)*500/1000=6.5. Returns -1 when nothing matches,
		/// including X of 0 or beyond the last point.
		/// </summary>
		protected virtual float validateForTSCurve(Curve objCurve,Point objPoint)
		{
			float position=-1;
			bool found=false;
			float newSpeed=0,oldSpeed=0;
			float oldData=0,newData=0;
			float speedToFind=0;
			float torqToFind=0;
			float torque=objPoint.XValue;
			int noOfDataSets=objCurve.NoOfPoints;
			int k=1;
			//
			while(found==false && k<=noOfDataSets)
			{
				oldSpeed=newSpeed;
				oldData=newData;
				newSpeed=objCurve.getPoint(k).XValue;
				newData=objCurve.getPoint(k).YValue;
				//
				if(torque!=0 && torque==newSpeed)
					found=true;
				else if((torque>oldSpeed) && (torque<newSpeed))
					found=true;
				else k++;
			}
			//			
			if(k<=noOfDataSets)
			{
				// When both ends share the same X, as with a match on a repeated X, the earlier
				// point's value is returned and no division by zero happens.
				speedToFind=torque;
				//
				if(newSpeed==oldSpeed)
					torqToFind=oldData;
				else
					torqToFind=((((newData-oldData)*(speedToFind-oldSpeed))/(newSpeed-oldSpeed))+oldData);
				//
				position=torqToFind;
			}
			//
			return position;
		}

		/// <summary>
		/// Returns the squared RMS velocity of one segment; calculateFinalReflections weights it by
		/// time and takes the root. The terms form a polynomial in the Jp-scaled acceleration a,
		/// the segment time T and the positive velocity v. With Jp=0 it reduces to v*v + a*T*v +
		/// a*a*T*T/3, the mean of (v+a*t)^2 over the segment, so v=0, a=6, T=1 give about 12.
		/// </summary>
		public virtual float findVelocityRMS(Segment objSegment)
		{
			float fltRMSAbsValue=0;		// Stores Required RMS Velocity^2 Value and not the absolute RMS Value
			float posVel=0;
			float negVel=0;
			float accel=0;
			float timeTotal=0;
			negVel=objSegment.getSIValue((int)ReflectionParameters.ALLPARAMS.NEGVELOCITY);
			posVel=objSegment.getSIValue((int)ReflectionParameters.ALLPARAMS.POSVELOCITY);
			accel=objSegment.getSIValue((int)ReflectionParameters.ALLPARAMS.PEAKACCELERATION);
			timeTotal=objSegment.getSIValue((int)ReflectionParameters.ALLPARAMS.TOTALCYCLETIME);
			float fltJp=objSegment.getSIValue((int)ReflectionParameters.ALLPARAMS.OSPLUSUCOVER200);
			fltJp/=200;
			float fltJpFactor=1f/(1f-fltJp);
			float fltAccelFactor=accel*fltJpFactor;
			float fltSum=0.2667f*(fltAccelFactor*fltAccelFactor)*(fltJp*fltJp*fltJp)*(timeTotal*timeTotal);
			fltSum-=(float)(0.5*(fltAccelFactor*fltAccelFactor)*fltJp*(timeTotal*timeTotal));
			fltSum-=(float)(0.08*(fltAccelFactor*fltAccelFactor)*(fltJp*fltJp)*(timeTotal*timeTotal));
			fltSum-=fltAccelFactor*fltJp*timeTotal*posVel;
			fltSum+=(float)(0.3333*(fltAccelFactor*fltAccelFactor)*(timeTotal*timeTotal));
			fltSum+=fltAccelFactor*timeTotal*posVel;
			fltSum+=posVel*posVel;
			
			fltRMSAbsValue=fltSum;
			
			return fltRMSAbsValue;
		}

		//
		//This function sorts values in the vector according to the values obtained by the keys specified in the Sort Field
		// STEPS:
		//	1) Makebs the index Vector for the solution vector 
		//	2) Sorts the solution vector by Quick sort.
		//

		public virtual void sort(int intSortByField,int intSortOrder) 
		{
			
			// SortByField and SortOrder are static settings on QuickSort, shared by all callers,
			// so they are set immediately before each sort.
			QuickSort.SortByField=intSortByField;
			QuickSort.SortOrder=intSortOrder;
			//
			
			//Sort	
			m_vecSolutionList=QuickSort.sort(m_vecSolutionList);
			//

			this.lastSortField=intSortByField;
			this.lastSortOrder=intSortOrder;

			// Sorting replaces the list and moves solutions, so the accepted-index mapping must be
			// rebuilt to point at the new positions.
			updateValidSolutionsIndexMapping();
		}
			
		/*
		// Updates the selected results
		*/	
		private void updateValidSolutionsIndexMapping()
		{
			if(m_HashValidSolutionIndexMapping==null || m_vecSolutionList==null)
			{
				throw new DataException("Internal Error- SystemSizingSelector.updateValidSolutionsIndexMapping: m_HashValidSolutionIndexMapping or m_vecSolutionList is null.");
			}
			// Keys restart at 0 and follow the new list order of solutions with SelectedStatus 1.
			m_HashValidSolutionIndexMapping.Clear();
			//
			for	(int i=0;i<m_vecSolutionList.Count;i++)
			{
			if(((SystemSizingSolution)m_vecSolutionList[i]).SelectedStatus==1)
			{
				m_HashValidSolutionIndexMapping[m_HashValidSolutionIndexMapping.Count]=i;
			}
		
			}
		}

		//
		//Opens connection and initializes dataAccess object (if required)
		//
		private void ensureDalConnection()
		{
			//
			if(!m_bIsConOpen)
			{
				// The data access object is created once and reused across reopenings until
				// closeDalConnection discards it.
				if(!m_bIsDalInitialised)
				{
					m_oDataAccess= new StdDataAccess();
					m_bIsDalInitialised=true;
				}
				m_oDataAccess.openConnection();
				m_bIsConOpen=true;
			}
		}
		//
		//Closes dal connection and clears up dataaccess object
		//
		private void closeDalConnection()
		{
			//
			if(m_bIsDalInitialised)
			{
				if(m_bIsConOpen)
				{
					m_oDataAccess.closeConnection();
					m_bIsConOpen=false;
				}
				// The object is dropped even if its connection was already closed, so the next
				// ensureDalConnection creates a fresh one.
				m_oDataAccess=null;
				m_bIsDalInitialised=false;
			}
		}
	}
}
