/*
 * Declares the operations on a logged-in agent: login and readiness state, password change,
 * session creation, SIP address binding, service sign-in and readiness, and session actions such
 * as deliver, pickup, push, shelve and enqueue. Most actions return void and take a
 * RemoteCallBackHandler with a state object, so their outcome must come from that callback or from
 * later reads of the state properties. GetShelfList and GetQueueList instead return one page of
 * results directly, chosen by filter, page index and page size.
 */
using System;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Shelf;
using Dortarix.Tools.DB.PasswordPolicies;

namespace Dortarix.QuareVex.General
{
	public interface IAgent
	{
		int AgentID { get; }

		IAgentData AgentData { get; }

		AgentLogged LoginState { get; }

		AgentServerStatus ServerStatus { get; }

		AgentState State { get; }

		AgentReadiness ReadinessState { get; }

		DateTime ReadinessStateDate { get; }

		IEntity AgentEntity { get; set; }

		IAgentSessionList Sessions { get; }

		IAgentSkillList Skills { get; }

		DateTime PasswordAgeWarningDate { get; }

		int GetMinimumLength { get; }

		/// <summary>
		/// Of the four Logout overloads, only the password variant returns a bool, so it is the
		/// only one that reports its result directly.
		/// </summary>
		void Logout(bool bForced);

		void Logout(bool bForced, string machineName);

		void Logout(bool bForced, WorkForceSchedule automaticSchedule);

		bool Logout(string password, bool bForced);

		/// <summary>
		/// The result comes back as a PasswordPolicies value, which the caller reads to learn the
		/// outcome.
		/// </summary>
		PasswordPolicies ChangePassword(string oldPassword, string newPassword);

		void CreateSession(RemoteCallBackHandler cb, object state);

		void CreateSession(RemoteCallBackHandler cb, object state, IService service);

		IDevice Device { get; }

		void SetAddress(RemoteCallBackHandler cb, object state, string sipAddress);

		void UnSetAddress(RemoteCallBackHandler cb, object state);

		string SipAddress { get; }

		IAgentServiceList Services { get; }

		void SignIn(RemoteCallBackHandler cb, object state, IService service);

		void SignOut(RemoteCallBackHandler cb, object state, IService service);

		void SignInAll(RemoteCallBackHandler cb, object state);

		void SignOutAll(RemoteCallBackHandler cb, object state);

		void SetReady(RemoteCallBackHandler cb, object state, IService service);

		void SetNotReady(RemoteCallBackHandler cb, object state, IService service, IServiceNotReadyReason reason);

		void SetReadyAll(RemoteCallBackHandler cb, object state);

		void SetNotReadyAll(RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason);

		/// <summary>
		/// Extends the plain SetNotReadyAll overload with a countdown in seconds and an automatic
		/// WorkForceSchedule.
		/// </summary>
		void SetNotReadyAll(RemoteCallBackHandler cb, object state, IServiceNotReadyReason reason, int secondsLeft, WorkForceSchedule automaticSchedule);

		IServiceList ReadyServices { get; }

		int ReadyServicesCount { get; }

		string AgentEventContext { get; }

		IAgentCanDo CanDo { get; }

		/// <summary>
		/// Takes one handler for notifications, separate from the per-call callbacks the other
		/// methods receive.
		/// </summary>
		void SetDirectNotificationsHandler(RemoteCallBackHandler notificationsCB);

		void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia);

		[Obsolete("This method is deprecated. Use the overload with distributionType parameter.")]
		void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, bool pickup);

		/// <summary>
		/// Differs from the overload above only in its last parameter, a SessionDistribution in
		/// place of the bool pickup.
		/// </summary>
		void Deliver(RemoteCallBackHandler cb, object state, ISession session, bool noEarlyMedia, InteractionMediaType requestedMediaType, SessionDistribution distributionType);

		void PickupNext(RemoteCallBackHandler cb, object state, InteractionMediaType interactionMediaType, bool pickupAudioVideoCalls);

		void Pickup(RemoteCallBackHandler cb, object state, int sessionID);

		/// <summary>
		/// Identifies the session by number rather than by ISession, as Pickup, ChangeShelf,
		/// UnShelve and Enqueue also do.
		/// </summary>
		void Push(RemoteCallBackHandler cb, object state, int sessionID, int supervisorID, bool fromShelf);

		void ChangeShelf(RemoteCallBackHandler cb, object state, int sessionID, ShelfInfo shelfParameters);

		void UnShelve(RemoteCallBackHandler cb, object state, int sessionID);

		void UnShelve(RemoteCallBackHandler cb, object state, int sessionID, int supervisorID);

		void Enqueue(RemoteCallBackHandler cb, object state, int sessionID, IQueueContext context);

		/// <summary>
		/// pageIndex and pageSize select one page, and this interface does not fix whether
		/// pageIndex starts at zero.
		/// </summary>
		ShelfList GetShelfList(ShelfFilter filter, int pageIndex, int pageSize);

		Queue.QueueList GetQueueList(Queue.QueueFilter filter, int pageIndex, int pageSize);

		void UpdateScreenRecordToken(string hostData);

		void ChangeMachineName(string machineName, string domainName);
	}
}
