/*
 * Exposes a COM-visible print page whose output is an htm file under the presentation path, using
 * a horizontal rule as its line markup.
 */
using System.Runtime.InteropServices;

namespace quavavia.velsavan
{
	[ComVisible(true)]
	[ProgId("Sizing_Engine.ExportToWord")]
	public class ExportToWord : PrintPage
	{
		public ExportToWord()
		{
		}

		public override string getOutputFileName()
		{
			return PresentationPath + "\\SystemSizing\\ExportToWord.htm";
		}

		public override void initializePage()
		{
			TemplateAttribute = 15;
			strLine = "<hr noshade>";
		}

		/// <summary>
		/// Adds nothing to the base behaviour; PrintPage handles the page data entirely.
		/// </summary>
		public override void setPageData(string SystemPageSizingString)
		{
			base.setPageData(SystemPageSizingString);
		}

		public override void uninitializePage()
		{
		}
	}
}
