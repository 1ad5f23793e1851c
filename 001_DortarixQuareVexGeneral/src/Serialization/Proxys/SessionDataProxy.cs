/*
 * Reads and writes one session's data bag remotely, with ID holding the session ID and leading
 * every argument array. AddData and GetData go through SyncRequest under their own method names,
 * while RemoveData goes through AsyncRequest and returns nothing.
 */
using System;
using Dortarix.QuareVex.General.Stateless;
using System.Reflection;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class SessionDataProxy : Proxy<IDataBagStateless>, ISessionData, IDataBag
    {
        #region Constructor
        public SessionDataProxy(int sessionID, int componentID) : base(sessionID, componentID) { }
        #endregion

        #region Deserialization constructor.
        protected SessionDataProxy(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
        #endregion

        #region Methods
        public void AddData(object key, object _value)
        {
            // ID from Proxy root class contains session ID.
            SyncRequest(MethodBase.GetCurrentMethod().Name, new object[] { ID, key, _value });
        }

        public Object GetData(object key)
        {
            // ID from Proxy root class contains session ID.
            return SyncRequest(MethodBase.GetCurrentMethod().Name, new object[] { ID, key });
        }

        /// <summary>
        /// Unlike AddData and GetData, this uses AsyncRequest, and the name sent (RemoveData) comes
        /// from the method itself, so renaming the method changes the request.
        /// </summary>
        public void RemoveData(object key)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, new object[] { ID, key });
        }
        #endregion

        public int SessionID
        {
            get { return ID; }
        }
    }
}
