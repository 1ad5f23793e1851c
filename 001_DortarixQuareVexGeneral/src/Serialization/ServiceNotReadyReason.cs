using System;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// Service Not Ready Reason
    /// </summary>
    [Serializable]
    public class ServiceNotReadyReason : IServiceNotReadyReason
    {
        private readonly int ID;
        private readonly string name;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="notReadyReasonId"></param>
        /// <param name="notReadyReasonName"></param>
        public ServiceNotReadyReason(int notReadyReasonId, string notReadyReasonName)
        { 
            ID = notReadyReasonId;
            name = notReadyReasonName;
        }

        /// <summary>
        /// Gets notReadyReasonID
        /// </summary>
        public int NotReadyReasonID
        {
            get { return ID; }
        }

        /// <summary>
        /// Gets notReadyReasonName
        /// </summary>
        public string NotReadyReasonName 
        {
            get { return name; }
        }

        /// <summary>
        /// Gets Whether is Signing in
        /// </summary>
        public bool SignIn
        {
            get { return NotReadyReasonID == 409; }
        }

        /// <summary>
        /// Gets Whether is Signing out
        /// </summary>
        public bool SignOut
        {
            get { return NotReadyReasonID == 410; }
        }
    }
}
