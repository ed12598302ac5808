namespace quavavia.quicksearch
{
	/// <summary>
	/// Display strings of the quick search pages, looked up by resource id. The torque-speed
	/// graph titles are the ones the results page's own torque-speed graph shows.
	/// </summary>
	public class QSResource
	{
		public virtual string getCMTString(string strID)
		{
			switch (strID)
			{
				case "IDS_QS_GRAPH_TORQUESPEED": return "Torque Speed Curve";
				case "IDS_QS_GRAPH_TORQUESPEED_X": return "Speed";
				case "IDS_QS_GRAPH_TORQUESPEED_Y": return "Torque";
				default: return strID;
			}
		}
	}
}
