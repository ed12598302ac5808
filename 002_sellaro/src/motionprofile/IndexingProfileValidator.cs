using System.Windows.Forms;

using sellaro.units;
namespace sellaro.motionprofile
{
    /// <summary>
    /// User defined validation that is called before and after the
    /// indexing profile calculations.
    /// </summary>
    public interface IndexingProfileValidator
    {
        /// <summary>
        /// Text explaining the most recent false result.
        /// </summary>
        string LastMessage
        {
            get;
        }
        string LastStatus
        {
            get;
        }

        /// <summary>
        /// Returning false is taken to stop the indexing calculation.
        /// </summary>
        bool beforeCalculateIndexing(IndexingProfile indexingprofile);

        bool afterCalculateIndexing(IndexingProfile indexingprofile);
    }
}
