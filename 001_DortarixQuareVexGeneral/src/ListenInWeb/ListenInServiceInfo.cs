using Dortarix.QuareVex.General.Statistics.DataProvider;

namespace Dortarix.QuareVex.General.ListenInWeb
{
    /// <summary>
    /// ListenIn service info
    /// </summary>
    #pragma warning disable CA1034
    public class ListenInServiceInfo: IListenInServiceInfo
    #pragma warning restore CA1034
    {
        /// <summary>
        /// IListenInObjectInfo.ID
        /// </summary>
        public int id;

        /// <summary>
        /// IListenInObjectInfo.Name
        /// </summary>
        public string name;

        /// <summary>
        /// IListenInObjectInfo.ID
        /// </summary>
        public int ID
        {
            // The property and the public field id share one value.
            get { return id; }
            set { id = value; }
        }

        /// <summary>
        /// IListenInObjectInfo.name
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
    }
}
