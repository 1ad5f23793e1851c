using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Maintains a list of event IDs
	/// </summary>
	public class Event
	{
		/// <summary>
		/// Generic constructor
		/// </summary>
		public Event() {
		}

		/// <summary>
		/// DBChange events
		/// </summary>
		/// <remarks>
		/// The DBChange is the table affected by the changes
		/// </remarks>
		public enum DBChange
		{
			/// <summary>
			/// Members without an explicit value take the previous value plus one, so inserting a
			/// member here renumbers every member after it. Handlers are keyed by these numbers as
			/// plain ints.
			/// </summary>
			Agent = 200,
			AgentService,
			AgentTeam,
			AgentSkill,
			Service,
			Team,
			TeamService,
			Skill,
			Parameter,
			TraceParameter,
			Script,
			BlackList,
			ServiceBlackList,
			DaySetList,
			ContactRule,
			AddressType,
            Site,
            MonitoringVars,
            Workstation,
            SupervisorSite,
            Supervisor,
            SupervisorTeam,
            SupervisorService,
            SkillsACL,
            ServiceSkillsACL,
            SkillSkillsACL,
            SupervisorSkillsACL,
            License,
            MaintenanceTasks,
            StoragePath,
            DialPlan,
            UserProfile,
            /// <summary>
            /// UserProfile works out to 231 by auto-increment, so 232 is left unused. The members
            /// after this one continue from 234 (BusinessOutcome) up to ContactListStop at 241.
            /// </summary>
            ShelfCategory = 233,
            BusinessOutcome,
			DefaultList,
			ServiceCalendar,
			InstanceCreated,
			InstanceUpdated,
			InstanceDeleted,
			TimeZones,
			ContactListStop,
			/// <summary>
			/// Pinned to the value auto-increment already gives, so inserting a member above cannot
			/// move Template or Signature.
			/// </summary>
			Template = 242,
			Signature = 243,
		};

		/// <summary>
		/// Session events
		/// </summary>
		[SequencerAttribute]
		public enum Session
		{
			/// <summary>
			/// Each enum owns its own numeric block (Agent 100, Supervisor 150, DBChange 200,
			/// Session 300 and so on). The sorter keys handlers by the bare int, so overlapping
			/// blocks would make two event types share one handler slot.
			/// </summary>
			Create = 300,
			Distribute,
			CancelDistribution,
			AssignService,
			Enqueue,
			Dequeue,
			AssignAgent,
			DeassignAgent,
			Deliver,
			Connecting,
			Working,
			Wrapup,
			Reject,
			Overflow,
			Abandon,
			End,
			Terminate,
			Preview,
			PredictiveStart,
			BusinessOutcome,
			ContactID,
			OverflowFailed,
			PredictiveParked,
			Shelved,
			Unshelved
		};

		/// <summary>
		/// Call events
		/// </summary>
		[SequencerAttribute]
		public enum Call
        {
			Routing = 400,
			RouteEnd,
			Offering,
			Inviting,
			Connected,
			Held,
			Extended,
			Disconnected,
			Discarded,
			PredictiveStart,
			PredictiveWaiting,
			PredictiveEnd,
			PredictiveDisconnected,
			Recycled,
			PredictiveDiscarded,
			PredictiveParked,
			PhoneOperationRequested
		};

		/// <summary>
		/// Agent events
		/// </summary>
		[SequencerAttribute]
		public enum Agent
		{
			/// <summary>
			/// Agent covers 100 to 111, which stays below the Supervisor block starting at 150.
			/// </summary>
			Logout = 100,
			Login,
			NotReady,
			Ready,
			Idle,
			Reserved,
			Previewing,
			Busy,
			Wrapup,
			SetExtension,
			UnSetExtension,			
			AgentServiceStateChanged
		};
		
		/// <summary>
		/// AgentSession events
		/// </summary>
		[SequencerAttribute]
		public enum AgentSession
		{
			Create = 500,
			AddInteraction,
			RemoveInteraction,
			InteractionConnected,
			Terminate,
			WrapupTimeout,
			PreviewTimeout,
			StartInteraction,
			CancelWaiting,
			EndWrapup,
			AgentCallStateChanged,
			AssignService,
			AgentEmailEvent,
			ExecuteScript,
			RequestedWrapup,
			ScreenRecordingStarted,
			ScreenRecordingStopped,
			BusinessOutcome,
			AgentMessageEvent,
			ScreenRecordingFailed,
			ExtendedWrapup,
		};

		/// <summary>
		/// ParkServer events
		/// </summary>
		[SequencerAttribute]
		public enum ParkServer
		{
			AnnouncementComplete = 700,
			DTMFReceived,
			InstantMessage,
			RecordStarted,
			SpeechReceived,
			SpeechComplete,
		};

		/// <summary>
		/// Service client events
		/// </summary>
		[SequencerAttribute]
		public enum Service
		{
			StateChanged = 600,
		};

		/// <summary>
		/// General events
		/// </summary>
		public enum General
		{
			/// <summary>
			/// OutboundOutcome and TraceDumper take 801 and 802, so the explicit values from 803
			/// onwards continue the same run with no gap.
			/// </summary>
			ServerManagerSuspending = 800,
			OutboundOutcome,
			TraceDumper,
			SystemBoot = 803,
			SystemShutdown = 804,
			NoAgentsOnService = 805,
			InstanceBoot = 806,
			InstanceShutdown = 807,
			Generic = 808,
			InstanceSuspending = 809,
			InstanceSuspendCompleted = 810,
			InstanceForcedShutdown = 811,
		};
		
		/// <summary>
		/// Reporting events
		/// </summary>
		public enum Reporting
		{
			Queue = 1000,
			Agent,
			Preview,
			SessionTerminate
		};

		/// <summary>
		/// IM/Chat events
		/// </summary>
		[SequencerAttribute]
		public enum IM
		{
			NewIM = 2000,
			NewSentIM,
		};

		public enum Message
		{
			/// <summary>
			/// Message starts at 1101, clear of Reporting (1000 to 1003) and of the other blocks.
			/// </summary>
			Done = 1101,
			Cancel,
			Transfer,
		}

		/// <summary>
		/// Component location events
		/// </summary>
		/// <remarks>
		/// The notification is sent when a new component location sent an event to Notifier Server
		/// </remarks>
		public enum ComponentLocation 
		{
			LocationChanged = 3000,
		};

		/// <summary>
		/// Supervisor events.
		/// </summary>
		[SequencerAttribute]
		public enum Supervisor
		{
			/// <summary>
			/// Supervisor sits at 150 and 151, inside the gap between Agent (ends at 111) and
			/// DBChange (starts at 200).
			/// </summary>
			ReadyForHelp = 150,
			NotReadyForHelp,
		}

		public enum Email
		{
			/// <summary>
			/// Email uses 900 to 905, between General (800s) and Reporting (1000s).
			/// </summary>
			Receive = 900,
			Send,
			Done,
			Cancel,
			Reject,
			Transfer,
		}
	}
}
