/*
 * Represents one agent on the client side and forwards most IAgent operations to a remote
 * IAgentStateless service through the Proxy base class. Each forwarding member sends a remote
 * method name, then the agent ID, then its own arguments. SyncRequest returns a result that the
 * member casts to its declared type. AsyncRequest returns nothing here; its callback and state are
 * passed along, so any result has to come back through the callback. The only state this class
 * adds is a cached password-age warning date, and passwords are AES-encrypted before they leave
 * the proxy.
 */
using System;
using System.Data.SqlClient;
using System.Net;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using Dortarix.Tools;
using Dortarix.Tools.DB;
using Dortarix.Tools.DB.PasswordPolicies;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    /// <summary>
    /// The protected constructor that takes SerializationInfo and StreamingContext, together with
    /// this attribute, lets the proxy be serialized and rebuilt on the other side.
    /// </summary>
    [Serializable]
    public class AgentProxy : Proxy<IAgentStateless>, IAgent
    {
        /// <summary>
        /// Stays null until PasswordAgeWarningDate is first read. After that read it holds the
        /// server's answer for the lifetime of this instance.
        /// </summary>
        private DateTime? _passwordWarningAgeCache = null;

        /// <summary>
        /// Builds the event context key from the ID alone and makes no remote call, so callers can
        /// compute it without a proxy. For example, agentID 42 gives "Agent_42".
        /// </summary>
        public static string GetAgentContext(int agentID)
        {
            return "Agent_" + agentID;
        }

        public AgentProxy(int ID, int componentID)
            : base(ID, componentID)
        {
        }

        public AgentProxy(int ID, int componentID, IPEndPoint endPoint)
            : base(ID, componentID, endPoint)
        {
        }

        /// <summary>
        /// Deserialization constructor. It only delegates to the base class, so any restoring of
        /// state happens in Proxy.
        /// </summary>
        protected AgentProxy(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// Another name for the base ID, which is the agent ID sent as the first argument of every
        /// request.
        /// </summary>
        public int AgentID
        {
            get { return ID; }
        }

        public DateTime PasswordAgeWarningDate
        {
            get
            {
                // The first read makes one remote call, and every later read returns the stored
                // value without contacting the server again. A change on the server is not seen by
                // this instance.
                if (!_passwordWarningAgeCache.HasValue)
                {
                    // Unboxing a null reply to DateTime throws a NullReferenceException, so in
                    // that case the cache stays empty and the next read retries.
                    _passwordWarningAgeCache = (DateTime)SyncRequest("GetPasswordAgeWarning", ID);
                }
                return _passwordWarningAgeCache.Value;
            }
        }

        public int GetMinimumLength
        {
            get
            {
                // Not cached, so every read is a separate remote round trip.
                return (int)SyncRequest("GetMinimumLength", ID);
            }
        }

        public IAgentData AgentData
        {
            get
            {
                return (IAgentData)SyncRequest("GetAgentData", ID);
            }
        }

        public AgentLogged LoginState
        {
            get
            {
                // Unlike most getters, this one uses the generic SyncRequest overload and passes
                // 10000 before the method name.
                return (AgentLogged)SyncRequest<IAgentStateless>(10000, "GetLoginState", ID);
            }
        }
        public AgentServerStatus ServerStatus
        {
            get
            {
                // Uses the same generic overload with 10000 as LoginState does.
                return (AgentServerStatus)SyncRequest<IAgentStateless>(10000, "GetServerStatus", ID);
            }
        }

        public AgentState State
        {
            get
            {
                return (AgentState)SyncRequest("GetState", ID);
            }
        }

        public AgentReadiness ReadinessState
        {
            get
            {
                return (AgentReadiness)SyncRequest("GetReadinessState", ID);
            }
        }

        public DateTime ReadinessStateDate
        {
            get
            {
                return (DateTime)SyncRequest("GetReadinessStateDate", ID);
            }
        }

        /// <summary>
        /// Returns the Entity of the Agent
        /// </summary>
        public IEntity AgentEntity
        {
            // The getter's literal name "GetAgentEntity" is the remote method name. A property
            // cannot use GetCurrentMethod here, because that would send the accessor name
            // "get_AgentEntity".
            get
            {
                return (IEntity)SyncRequest("GetAgentEntity", ID);
            }
            set
            {
                // Sent through AsyncRequest, so the setter returns without waiting for the server
                // to apply the value.
                AsyncRequest("SetAgentEntity", ID, value);
            }
        }

        public IAgentSessionList Sessions
        {
            get
            {
                return (IAgentSessionList)SyncRequest("GetSessions",ID);
            }
        }

        public IAgentSkillList Skills
        {
            get
            {
                return (IAgentSkillList)SyncRequest("GetSkills",ID);
            }
        }

        public void Logout(bool bForced)
        {
            // GetCurrentMethod().Name gives "Logout" for every overload, so the remote side has to
            // tell the overloads apart by their argument lists. Renaming this method also changes
            // the remote call name.
            SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, bForced);
        }
        public void Logout(bool bForced, string machineName)
        {
            SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, bForced, machineName);
        }
        public void Logout(bool bForced, WorkForceSchedule automaticSchedule)
        {
            SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, bForced, automaticSchedule);
        }
        public bool Logout(string password, bool bForced)
        {
            // The password is encrypted with AESHelper before it reaches SyncRequest, so the plain
            // text is never put into the request. The boolean reply is the result of the logout.
            return (bool)SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, global::Dortarix.Tools.AESHelper.EncryptString(password) , bForced);
        }
   
        public PasswordPolicies ChangePassword(string oldPassword, string newPassword)
        {
            // Both passwords are encrypted separately, and they are sent old first, then new. The
            // reply is cast to PasswordPolicies, which is presumably what the server checks the
            // new password against.
            return  (PasswordPolicies)SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, global::Dortarix.Tools.AESHelper.EncryptString(oldPassword),
                global::Dortarix.Tools.AESHelper.EncryptString(newPassword));
        }

        public void CreateSession(RemoteCallBackHandler cb, object state)
        {
            // Callback and state follow the ID, which is the same order every asynchronous member
            // here uses.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void CreateSession(RemoteCallBackHandler cb, object state, IService service)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service);
        }

        public IDevice Device
        {
            get
            {
                return (IDevice)SyncRequest("GetDevice", ID);
            }
        }

        public void SetAddress(RemoteCallBackHandler cb, object state, string sipAddress)
        {
            // The SIP address is passed as the last argument. SipAddress reads it back with a
            // separate synchronous call.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sipAddress);
        }

        public void UnSetAddress(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public string SipAddress
        {
            get
            {
                return (string)SyncRequest("GetSipAddress", ID);
            }
        }

        public IAgentServiceList Services
        {
            get
            {
                return (IAgentServiceList)SyncRequest("GetServices", ID);
            }
        }

        public void SignIn(RemoteCallBackHandler cb, object state, IService service)
        {
            // SignIn, SignOut, SetReady and SetNotReady act on one service. Their All variants
            // leave out the service and apply to every service.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service);
        }

        public void SignOut(RemoteCallBackHandler cb, object state, IService service)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service);
        }

        public void SignInAll(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void SignOutAll(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void SetReady(RemoteCallBackHandler cb, object state, IService service)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service);
        }

        public void SetNotReady(RemoteCallBackHandler cb, object state, IService service, IServiceNotReadyReason reason)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service, reason);
        }

        public void SetReadyAll(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void SetNotReadyAll(RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, reason);
        }

        /// <summary>
        /// This overload of SetNotReadyAll adds secondsLeft and a schedule. Because the method name
        /// is read by reflection, all three overloads are sent as "SetNotReadyAll" and differ only
        /// in their arguments.
        /// </summary>
        public void SetNotReadyAll(RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason, int secondsLeft, WorkForceSchedule automaticSchedule)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, reason, secondsLeft, automaticSchedule);
        }

        public IServiceList ReadyServices
        {
            get
            {
                return (IServiceList)SyncRequest("GetReadyServices", ID);
            }
        }

        public int ReadyServicesCount
        {
            get
            {
                // Sends "CountReadyServices" rather than fetching ReadyServices, so the client
                // gets a count without transferring the list.
                return (int)SyncRequest("CountReadyServices", ID);
            }
        }

        public string AgentEventContext
        {
            get 
            {
                // Computed locally from the agent ID with no remote call. For agent 7 it gives
                // "Agent_7".
                return GetAgentContext(this.AgentID);
            }
        }

        public bool CanDoCreateNewEmail
        {
            get
            {
                return (bool)SyncRequest("CanDoCreateNewEmail" , ID);
            }
        } 

        #region Deliver

        public void SetDirectNotificationsHandler(RemoteCallBackHandler notificationsCB)
        {
            // Registers a callback for direct notifications. No state object is passed, unlike the
            // other asynchronous calls.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, notificationsCB);
        }

        public void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, session, noEarlyMedia);
        }

        public void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, bool pickup)
        {
            // All three Deliver overloads send the name "Deliver". This one adds the requested
            // media type and a pickup flag.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, session, noEarlyMedia, requestedMediaType, pickup);
        }

        public void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, SessionDistribution distributionType)
        {
            // Passes a SessionDistribution where the previous overload passes a pickup flag. The
            // argument types therefore decide which remote overload is used.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, session, noEarlyMedia, requestedMediaType, distributionType);
        }

        #endregion

        public void PickupNext(RemoteCallBackHandler cb, object state, InteractionMediaType interactionMediaType, bool pickupAudioVideoCalls)
        {
            // Does not name a session. The media type and the audio/video flag are sent for the
            // server to use when picking the next one.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, interactionMediaType, pickupAudioVideoCalls);
        }

        public void Pickup(RemoteCallBackHandler cb, object state, int sessionID)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID);
        }

        public void Push(RemoteCallBackHandler cb, object state, int sessionID, int supervisorID, bool fromShelf)
        {
            // Sends the session, the supervisor ID and whether the session comes from the shelf,
            // in that order after callback and state.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID, supervisorID, fromShelf);
        }

        public void ChangeShelf(RemoteCallBackHandler cb, object state, int sessionID, Shelf.ShelfInfo shelfParameters)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID, shelfParameters);
        }

        public void UnShelve(RemoteCallBackHandler cb, object state, int sessionID)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID);
        }

        public void UnShelve(RemoteCallBackHandler cb, object state, int sessionID, int supervisorID)
        {
            // Same as the other UnShelve, but it also sends a supervisor ID.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID, supervisorID);
        }

        public void Enqueue(RemoteCallBackHandler cb, object state, int sessionID, IQueueContext context)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sessionID, context);
        }

        public Shelf.ShelfList GetShelfList(Shelf.ShelfFilter filter, int pageIndex, int pageSize)
        {
            // Paging arguments are passed through without any check on the client side. Their
            // handling, including zero or negative values, depends on the server.
            return (Shelf.ShelfList)SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, filter, pageIndex, pageSize);
        }

        public Queue.QueueList GetQueueList(Queue.QueueFilter filter, int pageIndex, int pageSize)
        {
            // Follows the same pattern as GetShelfList, with a queue filter and the same paging
            // arguments.
            return (Queue.QueueList)SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, filter, pageIndex, pageSize);
        }

        public void UpdateScreenRecordToken(string hostData)
        {
            // Asynchronous and without a callback, so the caller gets no confirmation.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, hostData);
        }

        public void ChangeMachineName(string machineName, string domainName)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, machineName, domainName);
        }

        public IAgentCanDo CanDo
        {
            get
            {
                // Not cached, so each read fetches a new IAgentCanDo from the server.
                return (IAgentCanDo) SyncRequest("GetCanDo", ID);
            }
        }
    }
}
