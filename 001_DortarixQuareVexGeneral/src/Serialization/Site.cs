using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// Implements ISite Interface
    /// </summary>
    [Serializable]
    public class Site : ISite, ISerializable
    {
        private int siteID;
        private string siteName;
        private string siteAudioPrefix;
        private string siteVideoPrefix;

        /// <summary>
        /// Empty Ctor. Do not remove by Communication behavior
        /// </summary>
        public Site() {}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="id"></param>
		/// <param name="name"></param>        
        /// <param name="audioPrefix"></param>
        /// <param name="videoPrefix"></param>
		public Site(int id, string name, string audioPrefix, string videoPrefix) 
		{
			siteID = id;
			siteName = name;            
            siteAudioPrefix = audioPrefix;
            siteVideoPrefix = videoPrefix;
		}

        /// <summary>
        /// Create a new instance of Site class from serialization information
        /// </summary>
        /// <param name="info">Serialization Information</param>
        /// <param name="context">Streaming Context</param>
        protected Site(SerializationInfo info, StreamingContext context)
        {
            siteID = info.GetInt32("ID");
            siteName = info.GetString("N");
            siteAudioPrefix  = info.GetString("AP");
            siteVideoPrefix = info.GetString("VP");
        }

        #region ISite Implementation

        /// <summary>
        /// Gets SiteID
        /// </summary>
        public int SiteID
		{
            [System.Diagnostics.DebuggerStepThrough()]
			get { return siteID; } 
		}

		/// <summary>
		/// Gets SiteName
		/// </summary>
		public string SiteName
		{
            [System.Diagnostics.DebuggerStepThrough()]
			get { return siteName; }
		}

        /// <summary>
        /// Gets Audio Widget Prefix
        /// </summary>
        public string SiteAudioPrefix
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return siteAudioPrefix; }
        }

        /// <summary>
        /// Gets Video Widget Prefix
        /// </summary>
        public string SiteVideoPrefix
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return siteVideoPrefix; }
        }

        #endregion

        #region ISerializable Members

        /// <summary>
        /// Serialize the object
        /// </summary>
        /// <param name="info">Serialization Information</param>
        /// <param name="context">Streaming Context</param>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("ID", SiteID);
            info.AddValue("N", siteName);
            info.AddValue("AP", SiteAudioPrefix);
            info.AddValue("VP", SiteVideoPrefix);
        }

        #endregion
    }
}
