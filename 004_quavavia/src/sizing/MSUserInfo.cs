/*
 * Adds four string parameters to the user info set, keyed by the PREPEMAIL, PREPFROM, PREPPHONE
 * and CUSTEMAIL constants and held in the inherited m_objHash table. The constructor runs
 * initializeParameters, which first calls the base version and then adds these four entries, so
 * ParameterCount and ParameterEnumerator cover the base entries and these together. Reads and
 * writes go straight to the table by key.
 */
using System;
using System.Collections;
using sellaro.units;
using sellaro.units.Implementation;
using sellaro.exception;
using sellaro.sizing;

namespace quavavia.sizing
{
	/// <summary>
	/// Summary description for MSUserInfo.
	/// </summary>
	public class MSUserInfo : UserInfo
	{
		public MSUserInfo()
		{
			this.initializeParameters();
		}


		#region Predefined Constants used to identify keys into the Hashtable

		public const string PREPEMAIL			= "PREPEMAIL";
		public const string CUSTEMAIL			= "CUSTEMAIL";
		public const string PREPFROM			= "PREPFROM";
		public const string PREPPHONE			= "PREPPHONE";
	
		#endregion
	


		/// <summary>
		/// Indexer assignment adds a new key or replaces an existing entry, so ParameterCount only
		/// grows for keys not yet present.
		/// </summary>
		public override void setParameter(String index, Parameter objParam)
		{
			m_objHash[index]=objParam;
		}

		public override String getStringVal(string index)
		{
			Parameter temp = (Parameter) m_objHash[index];
			// A missing key yields null from the table, so this check turns an unknown key into a
			// CollectionException instead of a null result.
			if(temp==null)
				throw new CollectionException("Invalid index value. Please use constants as provided in the component class only");
			return temp.StringValue;
		}

		public override int ParameterCount
		{
			get
			{
				return m_objHash.Count;
			}
	
		}

		/// <summary>
		/// Enumerates the Parameter values, not their keys; Hashtable order does not follow
		/// insertion order.
		/// </summary>
		public override System.Collections.IEnumerator ParameterEnumerator
		{
			get
			{
				return m_objHash.Values.GetEnumerator();
			}
		}

		public override void initializeParameters()
		{
			base.initializeParameters();
            Parameter objPrepEmail = new Parameter(PREPEMAIL, (int)ParameterType.pSTRING,
                                                "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);

            Parameter objPrepFm = new Parameter(PREPFROM, (int)ParameterType.pSTRING,
                                                "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);

            Parameter objPrepPh = new Parameter(PREPPHONE, (int)ParameterType.pSTRING,
                                                "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);
            Parameter objCustEmail = new Parameter(CUSTEMAIL, (int)ParameterType.pSTRING,
                                            "", 0.0f, UnitSelection.getDefaultUnitID((int)ParameterGroup.No), (int)ParameterGroup.No, false);


            // Assigning by indexer overwrites any entry the base call may already hold under the
            // same key, where Add would throw.
            m_objHash[PREPEMAIL] = objPrepEmail;
            m_objHash[PREPFROM] = objPrepFm;
            m_objHash[PREPPHONE] = objPrepPh;
            m_objHash[CUSTEMAIL] = objCustEmail;
            
            objPrepEmail = null;
            objPrepFm = null;
            objPrepPh = null;
            objCustEmail = null;
		}
	}
}
