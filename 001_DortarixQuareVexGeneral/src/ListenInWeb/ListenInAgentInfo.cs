using Dortarix.QuareVex.General.Statistics.DataProvider;

namespace Dortarix.QuareVex.General.ListenInWeb
{
    /// <summary>
    /// ListenIn agent info
    /// </summary>
    #pragma warning disable CA1034
    public class ListenInAgentInfo: IListenInAgentInfo
    #pragma warning restore CA1034
    {
        /// <summary>
        /// IObjectInfo.ID
        /// </summary>
        public int id;

        /// <summary>
        /// IObjectInfo.Name
        /// </summary>
        public string name;

        /// <summary>
        /// IListenInObjectInfo.State
        /// </summary>
        public AgentState state;
        
        /// <summary>
        /// IListenInObjectInfo.StateTime
        /// </summary>
        public int stateTime;

        /// <summary>
        /// IObjectInfo.ID
        /// </summary>
        public int ID
        {
            // The public field and this property use the same storage, so a write through either
            // one is seen by both.
            get { return id; }
            set { id = value; }
        }

        /// <summary>
        /// IObjectInfo.Name
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// IListenInObjectInfo.State
        /// </summary>
        public AgentState State
        {
            // State and StateTime are set separately, and nothing here keeps them consistent with
            // each other.
            get { return state; }
            set { state = value; }
        }

        /// <summary>
        /// IListenInObjectInfo.StateTime
        /// </summary>
        public int StateTime
        {
            get { return stateTime; }
            set { stateTime = value; }
        }
    }
}
