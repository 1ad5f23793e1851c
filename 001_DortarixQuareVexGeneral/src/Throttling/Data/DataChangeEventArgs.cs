/*
 * Event arguments naming which data source changed; the source is fixed at construction.
 */
namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class DataChangeEventArgs : System.EventArgs
    {
        public DataSources Source { get; private set; }

        public DataChangeEventArgs(DataSources source)
        {
            Source = source;
        }
    }
}
