/*
 * Declares the agent-side operations of a stateless remoting surface. Every member takes the
 * agent's integer ID as its first argument instead of acting on a held agent object. Queries such
 * as state, readiness, skills, services and device return values directly. Actions that change
 * agent or session state (creating sessions, signing in and out, readiness, delivery, shelving)
 * take a RemoteCallBackHandler and an object state and return void. Several operations come as
 * overloads that add parameters to a shorter form, so an implementation must provide every
 * variant.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IAgentStateless
	{
		IAgentCanDo GetCanDo(int agentID);
		/// <summary>
		/// Answers one permission as a bool, alongside GetCanDo, which returns the whole
		/// IAgentCanDo object for the same agent.
		/// </summary>
		bool CanDoCreateNewEmail(int agentID);

		IAgentData GetAgentData(int agentID);

		AgentState GetState(int agentID);
	
		AgentReadiness GetReadinessState(int agentID);

		DateTime GetReadinessStateDate(int agentID);

		AgentLogged GetLoginState(int agentID);

		AgentServerStatus GetServerStatus(int agentID);

		IAgentSessionList GetSessions(int agentID);

		IAgentSkillList GetSkills(int agentID);

		DateTime GetPasswordAgeWarning(int agentID);

		int GetMinimumLength(int agentID);

		/// <summary>
		/// Every Logout form carries bForced. The three-argument variants below add either a
		/// machine name or a WorkForceSchedule, and the compiler picks between them by the static
		/// type of the third argument.
		/// </summary>
		void Logout(int agentID, bool bForced);

		void Logout(int agentID, bool bForced, string machineName);
		void Logout(int agentID, bool bForced, WorkForceSchedule automaticSchedule);

		/// <summary>
		/// Unlike the other Logout forms, this one returns bool and takes the password before
		/// bForced. That parameter order is what tells it apart from the machineName overload at
		/// compile time.
		/// </summary>
		bool Logout(int agentID, string password, bool bForced);

		/// <summary>
		/// Returns a PasswordPolicies object from the Dortarix.Tools.DB namespace rather than a
		/// bool, so the caller gets policy data back.
		/// </summary>
		Dortarix.Tools.DB.PasswordPolicies.PasswordPolicies ChangePassword(int agentID, string oldPassword, string newPassword);

		void CreateSession(int agentID, RemoteCallBackHandler cb, object state);

		/// <summary>
		/// Same as the CreateSession above, with an added IService argument.
		/// </summary>
		void CreateSession(int agentID, RemoteCallBackHandler cb, object state, IService service);

		IDevice GetDevice(int agentID);

		/// <summary>
		/// SetAddress and UnSetAddress take a callback, while GetSipAddress reads the address
		/// synchronously.
		/// </summary>
		void SetAddress(int agentID, RemoteCallBackHandler cb, object state, string sipAddress);

		void UnSetAddress(int agentID, RemoteCallBackHandler cb, object state);

		string GetSipAddress(int agentID);

		IAgentServiceList GetServices(int agentID);

		void SignIn(int agentID, RemoteCallBackHandler cb, object state, IService service);

		void SignOut(int agentID, RemoteCallBackHandler cb, object state, IService service);

		void SignInAll(int agentID, RemoteCallBackHandler cb, object state);

		void SignOutAll(int agentID, RemoteCallBackHandler cb, object state);

		void SetReady(int agentID, RemoteCallBackHandler cb, object state, IService service);

		void SetNotReady(int agentID, RemoteCallBackHandler cb, object state, IService service, IServiceNotReadyReason reason);

		void SetReadyAll(int agentID, RemoteCallBackHandler cb, object state);

		void SetNotReadyAll(int agentID, RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason);
		/// <summary>
		/// Extends the four-argument SetNotReadyAll above with a secondsLeft count and a
		/// WorkForceSchedule.
		/// </summary>
		void SetNotReadyAll(int agentID, RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason, int secondsLeft, WorkForceSchedule automaticSchedule);

		IServiceList GetReadyServices(int agentID);

		int CountReadyServices(int agentID);

		IEntity GetAgentEntity(int agentID);

		void SetAgentEntity(int agentID, IEntity agentEntity);

		void SetDirectNotificationsHandler(int agentID, RemoteCallBackHandler notificationsCB);

		void Deliver(int agentID, RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia);

		/// <summary>
		/// The Obsolete attribute has no error flag here, so calls to this overload still compile,
		/// with a warning. In the next overload its bool pickup is replaced by a
		/// SessionDistribution value.
		/// </summary>
		[Obsolete("This method is deprecated. Use the overload with distributionType parameter.")]
		void Deliver(int agentID, RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, bool pickup);

		void Deliver(int agentID, RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, SessionDistribution distributionType);

		/// <summary>
		/// PickupNext selects by media type, while Pickup below targets one sessionID.
		/// </summary>
		void PickupNext(int agentID, RemoteCallBackHandler cb, object state, InteractionMediaType interactionMediaType, bool pickupAudioVideoCalls);

		void Pickup(int agentID, RemoteCallBackHandler cb, object state, int sessionID);

		void Push(int agentID, RemoteCallBackHandler cb, object state, int sessionID, int supervisorID, bool fromShelf);

		void ChangeShelf(int agentID, RemoteCallBackHandler cb, object state, int sessionID, Shelf.ShelfInfo shelfParameters);

		void UnShelve(int agentID, RemoteCallBackHandler cb, object state, int sessionID);
		/// <summary>
		/// Adds a supervisorID to the UnShelve above.
		/// </summary>
		void UnShelve(int agentID, RemoteCallBackHandler cb, object state, int sessionID, int supervisorID);

		void Enqueue(int agentID, RemoteCallBackHandler cb, object state, int sessionID, IQueueContext context);

		/// <summary>
		/// Both list queries are paged by pageIndex and pageSize and narrowed by a filter object of
		/// their own type.
		/// </summary>
		Shelf.ShelfList GetShelfList(int agentID, Shelf.ShelfFilter filter, int pageIndex, int pageSize);

		Queue.QueueList GetQueueList(int agentID, Queue.QueueFilter filter, int pageIndex, int pageSize);

	    void UpdateScreenRecordToken(int agentID, string hostData);

		void ChangeMachineName(int agentID, string machineName, string domainName);
	}
}
