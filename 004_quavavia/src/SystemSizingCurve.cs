using System;
using System.Collections;
using sellaro.sizing;
using sellaro.units;

namespace quavavia
{
	public class SystemSizingCurve:Curve
	{
		public const string Peak_Curve="PEAK";
		public const string Continuous_Curve="CONTINUOUS";

		private Point objPoint;
		public virtual int CombinationID
		{
			get{return m_intCombinationID;}
			set{m_intCombinationID=value;}
		}
		private int m_intCombinationID;
		private String m_strCurveType;

		
		Hashtable objHash=Hashtable.Synchronized(new Hashtable());
		System.Data.OleDb.OleDbDataReader m_objRst=null;
		
		public SystemSizingCurve()
		{
		}
		public SystemSizingCurve(int CombinationID,string strCurveType)
		{
			m_intCombinationID=CombinationID;
			m_strCurveType=strCurveType;
		}
		public override String getCurveType()
		{
			return m_strCurveType;
		}
		public virtual void setCurveType(String strCurveType)
		{
			m_strCurveType=strCurveType;
		}
		public override int NoOfPoints
		{
			get
			{return objHash.Count;}
		}

		/// <summary>
		/// getPoint(). 
		/// </summary>
		/// <param name="intNo">intNo is in index on the list of Points. It starts from 1.</param>
		/// <returns></returns>
		public override Point getPoint(int intNo)
		{
			// With no points loaded this returns an empty Point rather than throwing.
			if(objHash.Count==0)
				return new Point();
            // Numbering starts at 1; a number above the count throws, but zero or a gap in PointNo
            // yields null.
            if(intNo>objHash.Count)
                throw new sellaro.exception.SizingException("The number specified is greater than the total number of points specified in the database.");

			return (Point)objHash["PointNo"+intNo];
			
		}
		public virtual void setDataSource(System.Data.OleDb.OleDbDataReader objRst)
		{
			m_objRst=objRst;
		}
		public override void SetPoints()
		{
			string strID=null;
			const int iHertz=4;
            const int iNinMtr=3;
			
			if(m_objRst==null)
				throw new sellaro.exception.SizingException("Data not Loaded from the Database.");

			int intCombinationID=0;
			bool blnNextPoint;
			do
			{
				// If the reader has not been advanced yet, reading a column throws, so it is
				// advanced once and retried.
				try
				{
					intCombinationID=Convert.ToInt32(m_objRst["AMPLIFIERMOTORCOMBID"]);
				}
				catch(InvalidOperationException ioEx)
				{
					strID=ioEx.Message;
					m_objRst.Read();
					intCombinationID=Convert.ToInt32(m_objRst["AMPLIFIERMOTORCOMBID"]);
				}

				if(intCombinationID!=m_intCombinationID)
	                throw new sellaro.exception.SizingException("Combination ID does not match. m_intCombinationID="+m_intCombinationID+", m_objRst.getInt(\"AMPLIFIERMOTORCOMBID\")="+intCombinationID);

				int intPointNo=Convert.ToInt32(m_objRst["PointNo"]);
				// Torque is converted with entity 10 and unit 3, speed with entity 4 and unit 4,
				// so stored points are in SI.
				float fltTorque=getSIValue(Convert.ToSingle(m_objRst["Torque"]),10 ,iNinMtr);
				float fltSpeed=getSIValue(Convert.ToSingle(m_objRst["Speed"]), 4, iHertz);
				objPoint=new Point();
				// Speed is the X value and torque the Y value.
				objPoint.setXYValues(fltSpeed,fltTorque);
				// A repeated PointNo overwrites the earlier point.
				objHash["PointNo"+intPointNo]=(Point)objPoint;
				
				// checking for the next curve point avialbility and the tests forthe combID. Curve Ife and combinationID.
				blnNextPoint=m_objRst.Read() && Convert.ToString(m_objRst["CURVETYPE"]).ToUpper().Equals(m_strCurveType) && Convert.ToInt32(m_objRst["AMPLIFIERMOTORCOMBID"])==m_intCombinationID;
			}
			while(blnNextPoint);
		}

		/// <summary>
		/// This function takes the fltVal the database database value and converts it to SI.
		/// The intEntityID and intUnitID will indicate the database units of the value.
		/// </summary>
		/// <param name="fltVal"></param>
		/// <param name="intEntityID"></param>
		/// <param name="intUnitID"></param>
		/// <returns></returns>
		float getSIValue(float fltVal,int intEntityID,int intUnitID)
		{
			float fltSIVal=0;

            UnitConverter objUnitConverter=new UnitConverter();

			fltSIVal=objUnitConverter.ConvertToSI(fltVal,intEntityID,intUnitID);

			objUnitConverter=null;

			return fltSIVal;
		}

		[STAThread]
		public static void Main(String[] args)
		{}
	}
}
