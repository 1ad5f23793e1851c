using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents the information of a SOFTPHONE node from a properties file
    /// </summary>
	[Serializable]
    public class MediaServerNodeInfo : NodeInfo, IMediaServerNodeInfo
	{
        /// <summary>
        /// Gets set the Type of the Media server component (common or side by side application)
        /// </summary>
        public MediaServerType[] MediaServerTypes { get; set; }

        /// <summary>
        /// Gets set the weight of the component.. This is used to balance the sessions.. the more
        /// weight a server has the more sessions it receives
        /// </summary>
        public int Weight { get; set; }

        /// <summary>
        /// Gets set Gets set the Mediaserver real SiteID
        /// </summary>
        public int SiteID { get; set; }

        /// <summary>
        /// Gets set the Mediaserver real Location ID
        /// </summary>
        public int LocationID { get; set; }
    }
}
