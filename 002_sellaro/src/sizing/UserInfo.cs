/*
 * Holds eight informational text fields (application, company, contact, address, phone, fax, rep,
 * notes) as Parameter objects in one static table. Because m_objHash is static, every UserInfo
 * instance reads and writes the same entries. Each constructor call re-runs initializeParameters,
 * which replaces all eight with fresh empty parameters. getStringVal reads a value back and
 * rejects unknown keys.
 */
using sellaro.units;
using sellaro.exception;
using System.Collections;

namespace sellaro.sizing
{
	/// <summary>
	/// Summary description for UserInfo.
	/// </summary>
	public class UserInfo : DBPersistent
	{
		public UserInfo()
		{
			initializeParameters();
		}
		/// <summary>
		/// Static and synchronized: one table is shared by all instances, and it is created before
		/// the first constructor runs, so initializeParameters always finds it ready.
		/// </summary>
		protected internal static Hashtable m_objHash = Hashtable.Synchronized( new Hashtable(13) );
		public virtual int ParameterCount
		{
			get
			{
				// This counts live entries: eight after initialization, or more if setParameter
				// adds a key outside the constants.
				return m_objHash.Count;
			}			
		}

		public virtual System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHash.Values.GetEnumerator();
			}			
		}

		public const string APPLNAME = "APPLNAME";
		public const string COMPANYNAME = "COMPANYNAME";
		public const string CONTACTNAME = "CONTACTNAME";
		public const string ADDRESS = "ADDRESS";
		public const string PHONE = "PHONE";
		public const string FAX = "FAX";
		public const string REP = "REP";
		public const string NOTES = "NOTES";

		public virtual void  setParameter(string index, Parameter objParam)
		{
			m_objHash[index] = objParam;
		}

		public virtual string getStringVal(string index)
		{
			Parameter param = (Parameter) m_objHash[index];
			// A missing key, or one mapped to null, comes back from the table as null and is
			// turned into a CollectionException.
			if (param == null)
			{
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			}
			return param.StringValue;
		}
		public virtual void initializeParameters()
		{
			Parameter param_APPLNAME = new Parameter(APPLNAME, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_COMPANYNAME = new Parameter(COMPANYNAME, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_CONTACTNAME = new Parameter(CONTACTNAME, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999),999, false);
			Parameter param_ADDRESS = new Parameter(ADDRESS, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_PHONE = new Parameter(PHONE, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 27, false);
			Parameter param_FAX = new Parameter(FAX, Parameter.INFORMATIVE, "", 0,UnitSelection.getDefaultUnitID(999), 999, false);
			Parameter param_REP = new Parameter(REP, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999),999, false);
			Parameter param_NOTES = new Parameter(NOTES, Parameter.INFORMATIVE, "", 0, UnitSelection.getDefaultUnitID(999), 999, false);

			// Hashtable indexer assignment replaces an existing key, so repeated initialization
			// resets the values instead of failing on duplicates.
			m_objHash[(string) APPLNAME]	= param_APPLNAME;
			m_objHash[(string) COMPANYNAME] = param_COMPANYNAME;
			m_objHash[(string) CONTACTNAME]	= param_CONTACTNAME;
			m_objHash[(string) ADDRESS]		= param_ADDRESS;
			m_objHash[(string) PHONE]		= param_PHONE;
			m_objHash[(string) FAX]			= param_FAX;
			m_objHash[(string) REP]			= param_REP;
			m_objHash[(string) NOTES]		= param_NOTES;

			param_APPLNAME = null;
			param_COMPANYNAME = null;
			param_CONTACTNAME = null;
			param_ADDRESS = null;
			param_PHONE = null;
			param_FAX = null;
			param_REP = null;
			param_NOTES = null;
		}
	}
}
