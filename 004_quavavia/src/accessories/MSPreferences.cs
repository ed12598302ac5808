/*
 * Holds a set of preference settings as a synchronized Hashtable of Parameter objects, keyed by
 * the string constants declared on the class. The constructor creates the table and then calls
 * initializeParameters, which stores one default Parameter for each constant, so a new instance
 * starts with thirty entries. Callers read entries with getParameter, which throws a
 * CollectionException for an unknown key, and replace or add entries with setParameter.
 * ParameterEnumerator and ParameterCount expose the stored values and how many there are. Entries
 * are held by reference, so a Parameter returned by getParameter is the stored object itself.
 */
using System.Collections;

namespace quavavia.accessories
{
	/// <summary>
	/// The key constants below are the only names that initializeParameters seeds with defaults;
	/// setParameter also accepts any other key, but such a key has no default entry.
	/// </summary>
	public class MSPreferences : sellaro.sizing.DBPersistent
	{
		/// <summary>
		/// Each constant's value equals its own name and serves both as the Hashtable key and as
		/// the first argument of the matching Parameter, so changing a value changes the key that
		/// callers must pass.
		/// </summary>
		public const string APPLICATION_NAME		= "APPLICATION_NAME";
		public const string VOLTAGE					= "VOLTAGE";
		public const string MOTOR_TYPE				= "MOTOR_TYPE";
		public const string REDUCER1_TYPE			= "REDUCER1_TYPE";
		public const string REDUCER2_TYPE			= "REDUCER2_TYPE";
		public const string REDUCER3_TYPE			= "REDUCER3_TYPE";
		public const string REDUCER1_ENTRYTYPE		= "REDUCER1_ENTRYTYPE";
		public const string REDUCER2_ENTRYTYPE		= "REDUCER2_ENTRYTYPE";
		public const string LOAD_TYPE				= "LOAD_TYPE";
		public const string PROFILE_TYPE			= "PROFILE_TYPE";
		public const string APPLICATION_TYPE		= "APPLICATION_TYPE";
		public const string SHOW_IN_APPLICATION		= "SHOW_IN_APPLICATION";
		public const string SELECTION_TYPE			= "SELECTION_TYPE";
		public const string MOTOR_FILTER			= "MOTOR_FILTER";
		public const string DRIVE_FILTER			= "DRIVE_FILTER";
		public const string SAFEMARG_PEAK_TORQUE	= "SAFEMARG_PEAK_TORQUE";
		public const string SAFEMARG_CONT_TORQUE	= "SAFEMARG_CONT_TORQUE";
		public const string SAFEMARG_SPEED			= "SAFEMARG_SPEED";
		public const string SAFEMARG_RATIO			= "SAFEMARG_RATIO";
		public const string SAFEMARG_SHUNT			= "SAFEMARG_SHUNT";
		public const string MOTOR_PARTNO			= "MOTOR_PARTNO";
		public const string DRIVE_PARTNO			= "DRIVE_PARTNO";
		public const string RESULTS_COMBINATION		= "RESULTS_COMBINATION";
		public const string RESULTS_PER_PAGE		= "RESULTS_PER_PAGE";
		public const string SWAP_FLAG				= "SWAP_FLAG";
		public const string WITH_BRAKE				= "WITH_BRAKE";
		public const string RESULTS_SORTORDER		= "RESULTS_SORTORDER";
		public const string RESULTS_SORTFIELD		= "RESULTS_SORTFIELD"; 
		public const string RESULTS_VIEWMODE		= "RESULTS_VIEWMODE";
		public const string CURRENT_SYSVOLTAGE		= "CURRENT_SYSVOLTAGE";
		
		/// <summary>
		/// Maps key strings to Parameter objects. The table is wrapped with Hashtable.Synchronized,
		/// so single reads and writes from several threads are serialized, but enumerating it is
		/// not covered by that lock. The field is protected, so subclasses can read it or replace
		/// it directly.
		/// </summary>
		protected Hashtable m_objHashSelectorParameters;

		public virtual IEnumerator ParameterEnumerator
		{
			// Yields the stored Parameter values in the Hashtable's internal hash order, not in
			// the order of the constants. Adding a new key through setParameter during enumeration
			// makes the next MoveNext throw.
			get {return this.m_objHashSelectorParameters.Values.GetEnumerator();}
		}

		public virtual int ParameterCount
		{
			// This is thirty right after construction and grows only when setParameter stores a
			// key that is not already present.
			get {return this.m_objHashSelectorParameters.Count;}
		}

		public MSPreferences()
		{
			// The capacity of 30 matches the thirty entries that initializeParameters adds.
			// initializeParameters is virtual and runs here, before any subclass constructor body,
			// so an override sees subclass fields still at their default values.
			this.m_objHashSelectorParameters = Hashtable.Synchronized(new Hashtable(30));
			this.initializeParameters();
		}

		public virtual void setParameter(string index, sellaro.sizing.Parameter objParameter)
		{
			// Recreates the table only when the protected field has been set to null. The new
			// table is empty, so the defaults are not restored.
			if (this.m_objHashSelectorParameters == null)
				this.m_objHashSelectorParameters = Hashtable.Synchronized(new Hashtable(17));
			// The indexer adds or overwrites: the Parameter under an existing key is replaced, and
			// any other string becomes a new entry. A null index makes the Hashtable throw
			// ArgumentNullException. A null objParameter is stored as is and later makes
			// getParameter throw as if the key were absent.
			this.m_objHashSelectorParameters[index] = objParameter;
		}

		public virtual sellaro.sizing.Parameter getParameter(string index)
		{
			// The Hashtable indexer returns null for a missing key instead of throwing, so the
			// null check below is what detects an unknown key.
			sellaro.sizing.Parameter retParameter = (sellaro.sizing.Parameter)this.m_objHashSelectorParameters[index];

			// Keys are compared exactly. For example, getParameter("VOLTAGE ") with a trailing
			// space finds nothing and throws a CollectionException whose message includes that
			// index.
			if (retParameter == null)
				throw new sellaro.exception.CollectionException("Invalid index value - " + index +
					"! Please use constants as provided in the component class only");

			return retParameter;
		}

		protected virtual void initializeParameters()
		{
			// Every default has the same shape: the key constant, an integer, a default value as a
			// string, a float, two integers, and true. Only the three results-display entries
			// (sort order, sort field and view mode) pass 3 as the second argument; all the others
			// pass 1.
			sellaro.sizing.Parameter objParameterVoltage = new sellaro.sizing.Parameter(VOLTAGE, 
				1, "-999", 0, 0, 0, true);

			sellaro.sizing.Parameter objParameterMotorType = new sellaro.sizing.Parameter(MOTOR_TYPE,          
				1, "SERVO", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterReducer1Type = new sellaro.sizing.Parameter(REDUCER1_TYPE,
				1, "NONE", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterReducer2Type = new sellaro.sizing.Parameter(REDUCER2_TYPE,
				1, "NONE", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterReducer3Type = new sellaro.sizing.Parameter(REDUCER3_TYPE, 
				1, "NONE", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterLoadType = new sellaro.sizing.Parameter(LOAD_TYPE, 
				1, "LEADSCREW", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterProfileType = new sellaro.sizing.Parameter(PROFILE_TYPE, 
				1, "INDEXING", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterApplicationType = new sellaro.sizing.Parameter(APPLICATION_TYPE,
				1, "LINEAR", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterShowInApplication = new sellaro.sizing.Parameter(SHOW_IN_APPLICATION,
				1, "HIDE", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterSelectionType = new sellaro.sizing.Parameter(SELECTION_TYPE, 
				1, "DATABASE", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterMotorFilter = new sellaro.sizing.Parameter(MOTOR_FILTER, 
				1, "1", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterDriveFilter = new sellaro.sizing.Parameter(DRIVE_FILTER, 
				1,
				"2", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterSafemargPeakTorque = new sellaro.sizing.Parameter(SAFEMARG_PEAK_TORQUE, 
				1, "15", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterSafemargContTorque = new sellaro.sizing.Parameter(SAFEMARG_CONT_TORQUE, 
				1, "15", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterSafemargSpeed = new sellaro.sizing.Parameter(SAFEMARG_SPEED, 
				1, "15", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterSafemargRatio = new sellaro.sizing.Parameter(SAFEMARG_RATIO, 
				1, "10000", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterAppName = new sellaro.sizing.Parameter(APPLICATION_NAME, 
				1,
				"Untitled Application", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterMotorPartNo = new sellaro.sizing.Parameter(MOTOR_PARTNO, 
				1,
				"", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterDrivePartNo = new sellaro.sizing.Parameter(DRIVE_PARTNO, 
				1,
				"", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterResultsComb = new sellaro.sizing.Parameter(RESULTS_COMBINATION,
				1, "3", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterResultsPerPage = new sellaro.sizing.Parameter(RESULTS_PER_PAGE,
				1, "10", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterSwapFlag = new sellaro.sizing.Parameter(SWAP_FLAG,
				1, "0", 0, 0,0, true);
			
			sellaro.sizing.Parameter objParameterWithBrake = new sellaro.sizing.Parameter(WITH_BRAKE,
				1, "No", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterResultsSortOrder = 
				new sellaro.sizing.Parameter(RESULTS_SORTORDER, 3, 
				"SORT_ASCENDING", 0f, 0, 0, true);

			sellaro.sizing.Parameter objParameterResultsSortField =
				new sellaro.sizing.Parameter(RESULTS_SORTFIELD, 3, 
				"SORT_BY_DEFAULT", 0f, 0, 0, true);

			sellaro.sizing.Parameter objParameterReducer1EntryType = new sellaro.sizing.Parameter(REDUCER1_ENTRYTYPE,
				1, "MODEL", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterReducer2EntryType = new sellaro.sizing.Parameter(REDUCER2_ENTRYTYPE,
				1, "MODEL", 0, 0,0, true);

			sellaro.sizing.Parameter objParameterResultsViewMode = 
				new sellaro.sizing.Parameter(RESULTS_VIEWMODE, 3, 
				"SHOW_LIST_VALID", (float)quavavia.velsavan.ResultsPage.SHOW_LIST_VALID, 0, 0, true);

			sellaro.sizing.Parameter objParameterSysVoltage = 
				new sellaro.sizing.Parameter(CURRENT_SYSVOLTAGE, 
				1, "",  
				0, 0, 0, true);

			sellaro.sizing.Parameter objParameterSafemargShunt = new sellaro.sizing.Parameter(SAFEMARG_SHUNT, 1, "10", 0, 0,0, true);

			// The order of these assignments does not set the enumeration order, because Hashtable
			// orders entries by hash. Each key is the same constant used as the Parameter's name,
			// so every entry's key matches its own name. Because the indexer overwrites, a key
			// repeated here would keep only the later value.
			this.m_objHashSelectorParameters[VOLTAGE]				= objParameterVoltage;
			this.m_objHashSelectorParameters[MOTOR_TYPE]			= objParameterMotorType;
			this.m_objHashSelectorParameters[REDUCER1_TYPE]			= objParameterReducer1Type;
			this.m_objHashSelectorParameters[REDUCER2_TYPE]			= objParameterReducer2Type;
			this.m_objHashSelectorParameters[REDUCER3_TYPE]			= objParameterReducer3Type;
			this.m_objHashSelectorParameters[LOAD_TYPE]				= objParameterLoadType;
			this.m_objHashSelectorParameters[PROFILE_TYPE]			= objParameterProfileType;
			this.m_objHashSelectorParameters[APPLICATION_TYPE]		= objParameterApplicationType;
			this.m_objHashSelectorParameters[SHOW_IN_APPLICATION]	= objParameterShowInApplication;
			this.m_objHashSelectorParameters[SELECTION_TYPE]		= objParameterSelectionType;
			this.m_objHashSelectorParameters[MOTOR_FILTER]			= objParameterMotorFilter;
			this.m_objHashSelectorParameters[DRIVE_FILTER]			= objParameterDriveFilter;
			this.m_objHashSelectorParameters[SAFEMARG_PEAK_TORQUE]	= objParameterSafemargPeakTorque;
			this.m_objHashSelectorParameters[SAFEMARG_CONT_TORQUE]	= objParameterSafemargContTorque;
			this.m_objHashSelectorParameters[SAFEMARG_SPEED]		= objParameterSafemargSpeed;
			this.m_objHashSelectorParameters[SAFEMARG_RATIO]		= objParameterSafemargRatio;
			this.m_objHashSelectorParameters[APPLICATION_NAME]		= objParameterAppName;
			this.m_objHashSelectorParameters[MOTOR_PARTNO]			= objParameterMotorPartNo;
			this.m_objHashSelectorParameters[DRIVE_PARTNO]			= objParameterDrivePartNo;
			this.m_objHashSelectorParameters[RESULTS_COMBINATION]	= objParameterResultsComb;
			this.m_objHashSelectorParameters[RESULTS_PER_PAGE]		= objParameterResultsPerPage;
			this.m_objHashSelectorParameters[SWAP_FLAG]				= objParameterSwapFlag;
			this.m_objHashSelectorParameters[WITH_BRAKE]			= objParameterWithBrake;
			this.m_objHashSelectorParameters[RESULTS_SORTORDER]		= objParameterResultsSortOrder;
			this.m_objHashSelectorParameters[RESULTS_SORTFIELD]		= objParameterResultsSortField;
			this.m_objHashSelectorParameters[REDUCER1_ENTRYTYPE]	= objParameterReducer1EntryType;
			this.m_objHashSelectorParameters[REDUCER2_ENTRYTYPE]	= objParameterReducer2EntryType;
			this.m_objHashSelectorParameters[RESULTS_VIEWMODE]		= objParameterResultsViewMode;
			this.m_objHashSelectorParameters[CURRENT_SYSVOLTAGE]	= objParameterSysVoltage;
			this.m_objHashSelectorParameters[SAFEMARG_SHUNT]		= objParameterSafemargShunt;

			// The table already holds its own references, so clearing these locals leaves every
			// stored entry in place.
			objParameterVoltage = null;
			objParameterMotorType = null;
			objParameterReducer1Type = null;
			objParameterReducer2Type = null;
			objParameterReducer3Type = null;
			objParameterLoadType = null;
			objParameterProfileType = null;
			objParameterApplicationType = null;
			objParameterShowInApplication = null;
			objParameterSelectionType = null;
			objParameterMotorFilter = null;
			objParameterDriveFilter = null;
			objParameterSafemargPeakTorque = null;
			objParameterSafemargContTorque = null;
			objParameterSafemargSpeed = null;
			objParameterSafemargRatio = null;
			objParameterAppName = null;
			objParameterMotorPartNo = null;
			objParameterDrivePartNo = null;
			objParameterResultsComb = null;
			objParameterResultsPerPage = null;
			objParameterSwapFlag = null;
			objParameterWithBrake = null;
			objParameterResultsSortOrder = null;
			objParameterResultsSortField = null;
			objParameterReducer1EntryType = null;
			objParameterReducer2EntryType = null;
			objParameterResultsViewMode = null;
			objParameterSysVoltage = null;
			objParameterSafemargShunt = null;
		}
	}
}
