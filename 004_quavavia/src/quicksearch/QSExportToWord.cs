/*
 * Routes page generation through the Word export routine, using an unshaded HTML horizontal rule
 * as the separator line; the Word page type is stored in m_strWordPageType by setWordPageType.
 */
namespace quavavia.quicksearch
{
	/// <summary>
	/// Summary description for QSExportToWord.
	/// </summary>
	public class QSExportToWord : QSPrintPage
	{
		#region Implement QSPrintPage.

		public override void initializePage()
		{
			strLine = "<hr noshade>";

		}

		public override void setPageData(string SystemPageSizingString)
		{
			base.setPageData(SystemPageSizingString);
		}

		public override void uninitializePage()
		{

		}

		/// <summary>
		/// HTML generation is handed entirely to the Word export routine.
		/// </summary>
		public override void generateHTML()
		{
			generateExportToWordFile();

		}
		#endregion
		
		public virtual void setWordPageType(string strPageType)
		{
			m_strWordPageType = strPageType;
		}
	}
}
