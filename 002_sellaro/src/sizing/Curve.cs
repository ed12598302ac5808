using System;
using System.Collections;
using System.Data.OleDb;

using sellaro.exception;

namespace sellaro.sizing
{
	/// <summary> 
	/// Curve class contains information pertaining to the  torque-speed curve.
	/// It has  member variables which define the name of the amplifier, motor, frequnecy and voltage applicable for the selected configuration.
	/// It also has member variables which define the torque-speed points.
	/// </summary>
	/// <remarks>
	/// By saying <b> Curve objCurve;</b> <em> note that no space is allocated</em>.
	/// In other languages this sort of declaration would just declare the variable as a 
	/// pointer or reference, but not as a real object. However, you <b>must</b> create 
	/// the object you will use. This is done by using the new operator as shown in the following declaration - 
	///	<code>
	/// objCurve = new Curve();
	/// </code>
	/// </remarks>
	public class Curve
	{
		private Point objPoint = null;

		/// <summary>
		/// Keys take the form "Points" + point number, e.g. "Points3"; lookups use the same format.
		/// </summary>
		private Hashtable objHash = null;

		//informational variables
		private String strMtr= "";
		private String strDrv = "";
		private float fltVolt = 0.0f;
		private float fltFreq = 0.0f;
		private String strCurve = "";
		private OleDbDataReader m_objRst = null;
		private TorqueSpeedRecord m_objTsr = null;
		/// <summary>
		/// true: points come from the reader set in setDataSource; false: points come from
		/// UserDefinedPoints. Whichever setter ran last wins.
		/// </summary>
		private bool m_bFlag = true;
		private ArrayList m_objVect = null;

		public virtual String MotorName
		{
			get {return strMtr;}
		}

		public virtual String DriveName
		{
			get {return strDrv;}
		}

		public virtual float Voltage
		{
			get {return fltVolt;}
		}

		public virtual float Frequency
		{
			get{return fltFreq;}
		}


		public virtual int NoOfPoints
		{
			// Reads objHash, which the constructors always create, so this never fails on null; it
			// is 0 until SetPoints runs.
			get {return objHash.Count;}
		}

		public virtual ArrayList UserDefinedPoints
		{
			set
			{
				m_objVect = value;
				m_bFlag = false;
			}
		}

		///<summary>
		///Constructs a Curve object with default members
		///</summary>
		public Curve()
		{			
		 	strMtr = "";
			strDrv = "";
			fltVolt = 0.0f;
			fltFreq = 0.0f;
			strCurve = "";
			m_objRst = null;
			m_objTsr = null;
			m_bFlag = true;
			m_objVect = null;
			objHash = Hashtable.Synchronized(new Hashtable());
		}

		///<summary>
		///Constructs a Curve object with following initialization <br/>
		///objHash will contain points which are user defined.
		///</summary>
		///<param name="strMotor"> Name of the selected Motor.</param>
		///<param name="strDrive"> Name of the selected Drive.</param>
		///<param name="fltVoltage"> Voltage on which configuration is based.</param>
		///<param name="fltFrequency">Frequency on which configuration is based.</param>
		///<param name="strCurveType"> Sweeping type used for generating the curve.</param>
		public Curve(String strMotor, String strDrive, float fltVoltage, float fltFrequency, String strCurveType)
		{
			strMtr = "";
			strDrv = "";
			fltVolt = 0.0f;
			fltFreq = 0.0f;
			strCurve = "";
			m_objRst = null;
			m_objTsr = null;
			m_bFlag = true;
			m_objVect = null;

			objHash = Hashtable.Synchronized(new Hashtable());

			strMtr = strMotor;
			strDrv = strDrive;
			fltVolt = fltVoltage;
			fltFreq = fltFrequency;
			strCurve = strCurveType;
		}

		///<summary>
		/// This function retrieves the curve type from the Curve object.
		///</summary>
		///<returns> Curve Type as String.</returns>
		public virtual String getCurveType()
		{
			return strCurve;
		}

		///<summary>
		///This function retrieves the Xth point from within the Curve object by comparing the value passed with
		///the hash table which stores the indices of the points. The value returned is the point itself i.e. a Point object.
		///If the hash table is empty a new Point is returned.
		///</summary>
		/// <param name="intNo">X<sup>th</sup> point to be returned.</param>
		/// <exception cref="SizingException">
		///	Raises this exception if the number is greater than the number of points in the hash table.
		///	</exception>
		public virtual Point getPoint(int intNo)
		{
			if(objHash.Count.Equals(0))
			{
				return new Point();
			}

			// A number of 0 or less, or a point number missing from the hash, passes this check
			// and returns null rather than throwing.
			if(intNo > objHash.Count)
			{
				throw new SizingException("The number specified is greater than the total number of points specified in the database.");
			}

			return (Point)objHash["Points" + System.Convert.ToString(intNo)];
		}

		public virtual void setDataSource(OleDbDataReader objRst, TorqueSpeedRecord curRec)
		{
			m_objRst = objRst;
			m_objTsr = curRec;
			m_bFlag = true;
		}

		///<summary>This function within the Curve object searches for the corresponding points in the TorqueSpeedRecord
		///object and stores these points into the hash table.
		///</summary>
		public virtual void SetPoints()
		{
			if (m_bFlag)
			{
				if(m_objRst == null)
				{
					throw new SizingException("Data not Loaded from the Database.");
				}
				// Assumes the reader is already on a row and m_objTsr holds that row's key fields;
				// this loop only calls Read after a row has been used.
				bool b = true;
				do
				{		
					int intMotor = System.String.CompareOrdinal(m_objTsr.m_strDbMotor,strMtr);
					int intAmp = System.String.CompareOrdinal(m_objTsr.m_strDbAmp,strDrv);
					int intCurveType = System.String.CompareOrdinal(m_objTsr.m_strDbCurveType, strCurve);
					// Voltage and frequency differences are cut to int, so any gap under 1 counts
					// as a match, e.g. 230.6 against 230.0 gives 0.
					int intV = (int)(m_objTsr.m_strDbVolt - fltVolt);
					int intF = (int)(m_objTsr.m_fltDbFreq - fltFreq);
					// Rows must be sorted by motor, amplifier, voltage, curve type, then frequency
					// in ordinal order; the loop skips rows that sort before the target and stops
					// at the first row after it.
					if (intMotor == 0 && intAmp == 0 && intV == 0 && intCurveType == 0 && intF == 0)
					{
						// A repeated PointNo replaces the earlier point under the same key instead
						// of adding one.
						int iPtNo = (int) float.Parse(System.Convert.ToString(m_objRst["PointNo"]));
						float fltTorque = (float) float.Parse(System.Convert.ToString(m_objRst["Torque"]));
						float fltSpeed = (float) float.Parse(System.Convert.ToString(m_objRst["Speed"]));
						
						objPoint = new Point();
						// X is speed and Y is torque.
						objPoint.setXYValues(fltSpeed,fltTorque);
						
						objHash["Points" + System.Convert.ToString(System.Convert.ToString(iPtNo))] = objPoint;
						b = m_objRst.Read();
					}
					else if (intMotor < 0)
					{
						b = m_objRst.Read();
					}
					else if (intMotor == 0 && intAmp < 0)
					{
						b = m_objRst.Read();
					}
					else if (intMotor == 0 && intAmp == 0 && intV < 0)
					{
						b = m_objRst.Read();
					}
					else if (intMotor == 0 && intAmp == 0 && intV == 0 && intCurveType < 0)
					{
						b = m_objRst.Read();
					}
					else if (intMotor == 0 && intAmp == 0 && intV == 0 && intCurveType == 0 && intF < 0)
					{
						b = m_objRst.Read();
					}
					else
					{
						// Past the matching block; the reader stays on this row, and m_objTsr
						// still describes it, so a later Curve can go on from here.
						b = false;
					}

					if (b)
					{
						// Keeps m_objTsr in step with the current row, so the next pass compares
						// against the new record.
						m_objTsr.m_strDbMotor = System.Convert.ToString(m_objRst["MOTORMODEL"]);
						m_objTsr.m_strDbAmp = System.Convert.ToString(m_objRst["AMPLIFIERMODEL"]);
						m_objTsr.m_fltDbFreq = (float) float.Parse(System.Convert.ToString(m_objRst["CURVEFREQUENCY"]));
						m_objTsr.m_strDbCurveType = System.Convert.ToString(m_objRst["CURVETYPE"]);
						m_objTsr.m_strDbVolt = (float) float.Parse(System.Convert.ToString(m_objRst["SYSTEMVOLTAGE"]));
					}
				}while (b);
				return;
			}
			
			// User points are keyed from 1 in list order; points left from an earlier fill stay in
			// the hash and are not cleared.
			for (int i = 1; i <= m_objVect.Count; i++)
			{
				objHash["Points" + System.Convert.ToString(System.Convert.ToString(i))] = (Point) m_objVect[i - 1];
			}
		}
	}
}
