namespace sellaro.sizing
{
	/// <summary>
	/// Summary description for CurveCollection.
	/// </summary>
    public class CurveCollection
    {
        //HashTable contains all the curves
        private System.Collections.Hashtable objHashCurve;

        /// <summary>
        /// function for setting the curve with specified key.
        /// </summary>
        /// <param name="objCurve"></param>
        /// <param name="strKey"></param>
        /// <returns></returns>
        public virtual void setCurve(Curve objCurve, string strKey)
        {
            // Assigning through the indexer replaces any curve already stored under the same key
            // instead of adding a second one.
            objHashCurve[strKey] = objCurve;
        }

        /// <summary>
        /// function for getting the curve depending on the key.
        /// </summary>
        /// <param name="strKey"></param>
        /// <returns></returns>
        public virtual Curve getCurve(string strKey)
        {
            // A missing key returns null from the table, so callers receive null rather than an
            // exception.
            return (Curve)objHashCurve[strKey];
        }

        /// <summary>
        /// function for getting the count of the curves the Collection contains.
        /// </summary>
        /// <returns></returns>
        public virtual int NoOFCurves
        {
            get
            {
                return objHashCurve.Count;
            }

        }

        /// <summary>
        /// This function returns the Key iterator for the Curve Collections.
        /// </summary>
        public virtual System.Collections.IEnumerator KeyEnum
        {
            get
            {
                // The keys come from a synchronized wrapper, but enumerating them is not locked,
                // so the collection should not change while a caller iterates.
                System.Collections.IEnumerator it = objHashCurve.Keys.GetEnumerator();
                return it;
            }

        }

        public CurveCollection()
        {
            // The table starts at six slots with a load factor of 0.3, so it grows early and keeps
            // lookups short for a small number of curves.
            objHashCurve = System.Collections.Hashtable.Synchronized(new System.Collections.Hashtable(6, 0.3f));
        }        
    }
}
