#region usings

using System;

using Dortarix.QuareVex.General.Stateless;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Serialization.Args;
using Dortarix.QuareVex.General.Remoting;
using System.Security.Permissions;
using System.Reflection;
using Dortarix.QuareVex.General.Transfer;
using Dortarix.QuareVex.General.Shelf;

#endregion

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class AgentSessionProxy :
        Proxy<IAgentSessionStateless>,
        IAgentSession
    {   
		#region members
        
		/// <summary>
		/// These hold the objects given to the public constructor. After deserialization both stay
		/// null until Agent or Session rebuilds them from agentID and sessionID.
		/// </summary>
		protected IAgent agent;
		protected ISession session;
		/// <summary>
		///     AgentID
		/// </summary>
		int agentID;
		/// <summary>
		///     SessionID
		/// </summary>
		int sessionID;
		/// <summary>
		/// Kept as a short so it can be serialized and cast back to SessionType in Session; both
		/// constructors overwrite the -1.
		/// </summary>
		short sessionType=-1;

		#endregion

		#region context

		/// <summary>
		/// Builds the event context name by prefixing the ID, so 42 gives "AgentSession_42";
		/// AgentSessionEventContext calls this with the proxy's own ID.
		/// </summary>
		public static string GetAgentSessionContext(int agentSessionID)
		{
			return ("AgentSession_"+agentSessionID);
		}
		#endregion

        #region constructors

        /// <summary>
        /// agent and session must not be null, because their IDs and the session type are read here
        /// so the proxy can be rebuilt after serialization.
        /// </summary>
        public AgentSessionProxy(int agentSessionID, IAgent agent, ISession session, int componentID)
            :base(agentSessionID, componentID)
        {
			this.agent = agent;
			this.session = session;
			sessionType = (short)session.Type;
			agentID = agent.AgentID;
			sessionID = session.SessionID;
        }

		#region [Serializable] members
        /// <summary>
        /// Restores only the IDs and session type stored by GetObjectData under the same keys, so
        /// agent and session start null and are recreated lazily.
        /// </summary>
        protected AgentSessionProxy
            (
                SerializationInfo info,
                StreamingContext context
            )
            :
            base
            (
                info,
                context
			)
		{
			agentID = info.GetInt32("AID");
			sessionID = info.GetInt32("SID");
			sessionType = info.GetInt16("SType");	
		}
		#endregion
        #endregion

        #region Operation

        /// <summary>
        /// MethodBase.GetCurrentMethod().Name here yields this helper's own name, and that is the
        /// request name passed to AsyncRequest. Each caller puts its own method name first in args,
        /// followed by ID, callback, state and the operation's arguments. Overloads such as the
        /// Reschedule variants therefore send the same name and differ only in the arguments after
        /// it, and renaming a public operation changes the string sent.
        /// </summary>
        private void ExecuteAgentSessionOperation(params object[] args)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, args);
        }
        #endregion

        #region IAgentSession Members

        #region read
        public int AgentSessionID
        {
            get { return ID; }
        }

        public IAgent Agent
        {
            get 
			{
				// Built on first access from the stored agentID and the base componentID, then
				// cached, so later reads return the same proxy.
				if(agent==null)
					agent = new AgentProxy(agentID, componentID);
				return agent; 
			}
        }

        public ISession Session
        {
            get 
			{
				// The stored short is cast back to SessionType to build the proxy, which is then
				// cached like Agent.
				if(session==null)
					session = new SessionProxy(sessionID, componentID, (SessionType)sessionType);
				return session; 
			}
        }   

        public IService Service
            { 
				// The getter reads the reply of SyncRequest, while the setter goes through
				// AsyncRequest and reads nothing back.
				get{ return (IService)SyncRequest("GetService", ID); } 
				set{AsyncRequest("SetService", ID, value); }
            }  

		public AgentSessionState State
            { get{ 
				// This and the reads below ask the server on every access. A reply of another type
				// throws InvalidCastException, and a null reply throws when unboxed to an enum,
				// bool or int.
				return (AgentSessionState)SyncRequest("GetState", ID); } 
            }  

        public IInteractionLegList InteractionLegs
            { get{  return (IInteractionLegList)SyncRequest("GetInteractionLegs", ID); } 
            }  

        public IContactAddressList Addresses
            { get{  return (IContactAddressList)SyncRequest("GetAddresses", ID); } 
            }  

        public ICall Call
            { get{  return (ICall)SyncRequest("GetCall", ID); } 
            }  

        public bool SendServiceOnAlerting
            { get{  return (bool)SyncRequest("GetSendServiceOnAlerting", ID); } 
            }  

        public bool OpenServiceScriptOnDeliver
            { get{  return (bool)SyncRequest("GetOpenServiceScriptOnDeliver", ID); } 
            }  

		public IAgentSessionCanDo CanDoOperations
		{ get{ return (IAgentSessionCanDo)SyncRequest("GetCanDoOperations", ID); } 
		}  
		#endregion

		#region write
		public void Dial(RemoteCallBackHandler cb, object state, string sipData, string toAddress, 
			InteractionMediaType mediaType, IService service, string outgoingAddress)
        {            
			// The full Dial form; the shorter overload lands here too, so both send the same
			// argument list.
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, sipData, toAddress, mediaType, service, outgoingAddress);
        }

		public void Dial(RemoteCallBackHandler cb, object state, string sipData, string toAddress, 
			InteractionMediaType mediaType)
		{            
			// Passes null service and null outgoing address, so the request carries nine arguments
			// after the name, the same as the full form.
			Dial(cb, state, sipData, toAddress, mediaType, null, null);
		}

        public void Reschedule(RemoteCallBackHandler cb, object state, AgentSessionRescheduleArgs args)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, args);
        }

        public void Reschedule(RemoteCallBackHandler cb, object state, string address, DateTime rescheduleDate, 
					IAgent prefferedAgent)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, address, rescheduleDate, 
				prefferedAgent);
        }
        public void Reschedule(RemoteCallBackHandler cb, object state, string address, int addressTypeID, DateTime rescheduleDate, 
					IAgent prefferedAgent)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, address, addressTypeID, rescheduleDate, 
				prefferedAgent);
        }

		public void Reschedule(RemoteCallBackHandler cb, object state, string address, int addressTypeID, DateTime rescheduleDate, 
					IAgent prefferedAgent, bool mandatory)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, address, addressTypeID, rescheduleDate, 
				prefferedAgent, mandatory);
		}

		public void Reschedule(RemoteCallBackHandler cb, object state, string address, int addressTypeID, 
					DateTime rescheduleDate, IAgent prefferedAgent, bool mandatory, bool replaceCurrentAddress)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, address, addressTypeID, rescheduleDate, 
				prefferedAgent, mandatory, replaceCurrentAddress);
		}

        public void Discard(RemoteCallBackHandler cb, object state)
        {
            // Discard, Terminate and RequestWrapup each have a second overload that sends the same
            // name with one extra trailing argument.
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state );
        }

		public void Discard(RemoteCallBackHandler cb, object state, bool discardContact)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, discardContact);
		}

        public void EndWrapup(RemoteCallBackHandler cb, object state)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state );
		}

        public void Terminate(RemoteCallBackHandler cb, object state)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state );
        }

		public void Terminate(RemoteCallBackHandler cb, object state, bool terminateWhenReady)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, terminateWhenReady );
		}

		public void NewEmail(RemoteCallBackHandler cb, object state, string to)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, to); 
        }
        public void Consult(RemoteCallBackHandler cb, object state, string toAddress, string sipData, 
			InteractionMediaType mediaType, string outgoingAddress)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, 
				toAddress, sipData, mediaType, outgoingAddress); 
        }

        public void Transfer(RemoteCallBackHandler cb, object state, string toAddress, string sipData)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, 
				toAddress, sipData); 
        }

		public void Transfer(RemoteCallBackHandler cb, object state, TransferInfo parameters)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, parameters); 
		}

		public void SupervisorHelp(RemoteCallBackHandler cb, object state, string sipData, InteractionMediaType mediaType)
        {
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, 
				sipData, mediaType); 
        }

        public void ExecuteScript(RemoteCallBackHandler cb, object state, string script, string language)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state,
                script, language);
        }

        public string AgentSessionEventContext
		{
			get { return GetAgentSessionContext(AgentSessionID); }
			}

		public void RequestWrapup(RemoteCallBackHandler cb, object state)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state);
		}

		public void RequestWrapup(RemoteCallBackHandler cb, object state, int? wrapupTime)
		{
			// A null wrapupTime is still sent as an element of args, unlike the overload above,
			// which omits it.
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, wrapupTime);
		}

		public void ExtendWrapup(RemoteCallBackHandler cb, object state, int wrapupTime)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, wrapupTime);
		}
		
        public void StartScreenRecording(RemoteCallBackHandler cb, object state)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state);
        }

        public void StopScreenRecording(RemoteCallBackHandler cb, object state)
        {
            ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state);
        }

        public void Shelve(RemoteCallBackHandler cb, object state, ShelfInfo parameters)
		{
			ExecuteAgentSessionOperation(MethodBase.GetCurrentMethod().Name, ID, cb, state, parameters);
		}


		#endregion

		#region [Serializable] members
        /// <summary>
        /// Base data is written first. The keys here must match the ones the serialization
        /// constructor reads, or deserialization fails to find them.
        /// </summary>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(
            SerializationInfo info,
            StreamingContext context)
        {
            base.GetObjectData(info, context);
			info.AddValue("AID", agentID);
			info.AddValue("SID", sessionID);
			info.AddValue("SType", sessionType);
        }
		#endregion

		#endregion

		#region IOctcSessionEx Members

		#region read
		public int BusinessOutcome
            { get{  return (int)SyncRequest("GetBusinessOutcome", ID); }
			// Unlike the Service setter, this one uses SyncRequest and ignores its return value.
			set{ SyncRequest("SetBusinessOutcome", ID, value); }
            }  

        public string ScriptUrl
        {
            // The as cast turns a null or non-string reply into null instead of throwing, unlike
            // the other reads.
            get { return SyncRequest("GetScriptUrl", ID) as string; }
        }

        #endregion

        #endregion
    }
}
