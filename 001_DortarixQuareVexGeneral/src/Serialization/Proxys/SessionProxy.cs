/*
 * Represents a session on the client side as a serializable object that holds only the session ID
 * and component ID (through its Proxy base) plus an optionally cached session type, and turns
 * every ISession member into a named request. Property reads go through SyncRequest and their
 * results are cast to the property type, while most commands go through AsyncRequest, forwarding a
 * callback and state object where the signature has them. Request names are either literals or the
 * executing method's name obtained by reflection. The session type is the only value kept locally:
 * it can be given at construction or fetched once, and it is carried across serialization.
 */
using System;
using Dortarix.QuareVex.General;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using System.Reflection;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys 
{
    [Serializable]
    public class SessionProxy : Proxy<ISessionStateless>, ISession
    {
        #region Members
        /// <summary>
        /// Null means the type is not known yet; Type fills it on first read, and GetObjectData
        /// writes it out whether or not it has been filled.
        /// </summary>
        private SessionType? sessionType = null;
        #endregion

        #region Constructors
        public SessionProxy(int sessionID, int componentID, SessionType sessionType)
            :base(sessionID, componentID)
        {
           this.sessionType = sessionType;
        }

        /// <summary>
        /// Leaves sessionType null, so the first read of Type costs one GetType request.
        /// </summary>
        public SessionProxy(int sessionID, int componentID)
            : base(sessionID, componentID)
        { }
        #endregion

        #region Serialization operations
       
        /// <summary>
        /// Serialization constructor: the "SessionType" key must match the one written in
        /// GetObjectData, and the stored value may be null.
        /// </summary>
        protected SessionProxy(SerializationInfo info, StreamingContext context)
            :base(info, context)
        {
            sessionType = (SessionType?)info.GetValue("SessionType", typeof(SessionType?));
        }
        #endregion

        #region ISession Members
        /// <summary>
        /// The session ID is the ID held by the base class, and it is sent with every request
        /// below.
        /// </summary>
        public int SessionID { get { return ID; } }
        public ISessionData SessionData
        {
            get
            {
               // The current instance context is saved before the SessionDataProxy is built and
               // put back in the finally block, so the caller's context is restored whatever the
               // construction does to it, even when it throws.
               string previousContext = HostingHelper.GetInstanceFromContext();
               try
               {
                   // A new proxy is built on each read, from the same session ID and the
                   // componentID kept by the base class.
                   SessionDataProxy sp = new SessionDataProxy(SessionID, componentID);
                   return sp;
               }
               finally
               {
                   HostingHelper.SetInstanceContext(previousContext);
               }
               
            }
        }
        public SessionType Type
        {
            get { 
                
                    // Example: a proxy built with the two-argument constructor sends GetType on
                    // the first read and stores the result; later reads, including on copies made
                    // by serialization, return the stored value without a request.
                    if (!sessionType.HasValue)
                    {
                        sessionType = (SessionType)SyncRequest("GetType", ID);
                    }
                    return sessionType.Value;
            }
        }

        public string From
        {
           // Unlike Type, these address properties are not cached: each read sends a new request.
           get { return (string)SyncRequest("GetFrom", ID); }
        }
        public string FromAddress
        {
            get { return (string)SyncRequest("GetFromAddress", ID); }
        }
        public string FromDisplayName
        {
            get { return (string)SyncRequest("GetFromDisplayName", ID); }
        }
        public string To
        {
           get { return (string)SyncRequest("GetTo", ID); }
        }
        public string ToAddress
        {
            get { return (string)SyncRequest("GetToAddress", ID); }
        }
        public string ToDisplayName
        {
            get { return (string)SyncRequest("GetToDisplayName", ID); }
        }

        public ContactIdentifier Contact
        {
            get
            {
                return (ContactIdentifier)SyncRequest("GetContactID", ID);
            }
            set
            {
                // The setter goes through AsyncRequest and returns no result, while the getter
                // reads the value back with a synchronous GetContactID request.
                AsyncRequest("SetContactID", ID, value);
            }
        }

        public int ContactID
        {
            get
            {
                // Reads Contact once, so each read costs one GetContactID request; when no contact
                // is returned, -1 stands for no contact. Reading ContactID and ListID together
                // costs two requests.
                ContactIdentifier contact = Contact;
                if (contact != null)
                {
                    return contact.ContactID;
                }
                else
                    return -1;
            }
        }
        public int ListID
        {
            get
            {
                // Same rule as ContactID: -1 when the request returns no contact.
                ContactIdentifier contact = Contact;
                if (contact != null)
                {
                    return contact.ListID;
                }
                else
                    return -1;
            }
        }
        public int CallSiteID
        {
           get { return (int)SyncRequest("GetCallSiteID", ID); }
        }
        public InteractionMediaType RequestedMediaType
        {
            get { return (InteractionMediaType)SyncRequest("GetRequestedMediaType", ID); }
        }
        public IContactAddressList Addresses
        {
           get { return (IContactAddressList)SyncRequest("GetAddresses", ID);}
        }
        public IService Service
        {
            get { return (IService)SyncRequest("GetService", ID);  }
        }
        public IInteractionLeg InteractionLeg
        {
            get { return (IInteractionLeg)SyncRequest("GetInteractionLeg", ID); }
        }
        public int BusinessOutcome
        {
            get { return (int)SyncRequest("GetBusinessOutcome", ID); }
            // Unlike the Contact setter, this one goes through SyncRequest and discards its
            // result.
            set { SyncRequest("SetBusinessOutcome", ID, value); }
        }

        public int AddressTypeID
        {
            get { return (int)SyncRequest("GetAddressTypeID", ID); }
        }

        public void Reschedule(RemoteCallBackHandler cb, object state, DateTime rescheduleDate, RescheduleParameters parameters)
        {
            // GetCurrentMethod().Name yields "Reschedule" here, so the request name follows the
            // method name; renaming any of these methods changes the request sent. The callback
            // and state come right after the ID, ahead of the call's own arguments.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, rescheduleDate, parameters);
        }
        public void AssignService(RemoteCallBackHandler cb, object state,  IService service, string SNI)
        {
           AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, service, SNI);
        }

        public void Deliver(RemoteCallBackHandler cb, object state, IAgent agent, bool noEarlyMedia, bool directCall = false)
        {
            // directCall is always forwarded, with false when the caller leaves it out.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, agent, noEarlyMedia, directCall);
        }
        public void Speak(RemoteCallBackHandler cb, object state, string parkEventContext, SpeechInfo info, string ttsAdapter, string sttAdapter, string dtmf, bool awaitResponse, string displayName, int parkSeq, RemoteCallBackHandler eventHandler)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, parkEventContext, info, ttsAdapter, sttAdapter, dtmf, awaitResponse, displayName, parkSeq, eventHandler);
        }

        public void GetSpeechResponse(RemoteCallBackHandler cb, object state, string parkEventContext, string language, string sttAdapter, string dtmf, string displayName, int parkSeq, RemoteCallBackHandler eventHandler)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, parkEventContext, language, sttAdapter, dtmf, displayName, parkSeq, eventHandler);
        }

        public void Park(RemoteCallBackHandler cb, object state, string parkEventContext, string url, string displayName, int parkSeq, RemoteCallBackHandler eventHandler)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, parkEventContext, url, displayName, parkSeq, eventHandler);
        }
        
        public void Reject(RemoteCallBackHandler cb, object state, int rejectReponse, int reason)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, rejectReponse, reason);
        }
        public void Overflow(RemoteCallBackHandler cb, object state, string sipData, string destination, int reason, bool useRefer, string outgoingAddress, bool noEarlyMedia, int timeout, string chargingnumber, bool anonymous)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, sipData, destination, reason, useRefer, outgoingAddress, noEarlyMedia, timeout, chargingnumber, anonymous);
        }

        public void SendInstantMessage(RemoteCallBackHandler cb, object state, string message)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state, message);            
        }

        public void StartRecord(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }
        public void StopRecord(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }
        public IEmail NewEmail(string to)
        {
            // The one command that uses SyncRequest, since its result, cast to IEmail, is returned
            // to the caller.
            return (IEmail)SyncRequest(MethodInfo.GetCurrentMethod().Name, ID, to);
        }

        public void RequestScreenRecord(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void CancelScreenRecord(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        public void CancelDeliver()
        {
            // CancelDeliver and SetBusinessData send no callback or state, only the ID and their
            // own arguments.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID);    
        }

        public void SetBusinessData(string businessDataType, string businessDataValue,
                                    double businessDataMeasure1, double businessDataMeasure2,
                                    double businessDataMeasure3, DateTime businessDataMeasure4)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, businessDataType, businessDataValue, 
                        businessDataMeasure1, businessDataMeasure2, businessDataMeasure3, businessDataMeasure4);
        }


        #endregion


        #region Serializable interface
        /// <summary>
        /// Writes the base data first and then the possibly null session type under the key the
        /// serialization constructor reads.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("SessionType", sessionType);
        }

        public void SetBusinessOutcome(IAgent agent, int businessOutcome)
        {
            // Sends the same request name as the BusinessOutcome setter, but through AsyncRequest
            // and with the agent before the outcome.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, agent, businessOutcome);
        }
        #endregion
    }
}
