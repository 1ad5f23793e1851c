/*
 * Reasons an agent can be marked not ready. Each member except NULL takes its number from the
 * matching GeneralEvent member, so casting between the two enums keeps the meaning. That ties this
 * enum's values to GeneralEvent: reordering or renumbering GeneralEvent changes these numbers as
 * well.
 */
namespace Dortarix.QuareVex.General
{
	public enum AgentNotReadyReasonType
	{
		/// <summary>
		/// The only member with a fixed number instead of a GeneralEvent value; -1 marks that no
		/// reason is set.
		/// </summary>
		NULL						=-1,
		NotReadyYet					=(int)GeneralEvent.AgentNotReadyReasonNotReadyYet,
		Disconnected				=(int)GeneralEvent.AgentNotReadyReasonDisconnected,
		NotAnswering				=(int)GeneralEvent.AgentNotReadyReasonNotAnswering,
		ServiceStopped				=(int)GeneralEvent.AgentNotReadyReasonServiceStopped,
		RemovedFromService			=(int)GeneralEvent.AgentNotReadyReasonRemovedFromService,
		SupervisorRequest			=(int)GeneralEvent.AgentNotReadyReasonSupervisorRequest,
        AgentLogout                 =(int)GeneralEvent.AgentNotReadyReasonAgentLogout,
        InteractionTimerExpired     =(int)GeneralEvent.AgentNotReadyReasonInteractionTimerExpired,
        ServiceSignIn               =(int)GeneralEvent.AgentNotReadyReasonServiceSignIn,
        ServiceSignOut              =(int)GeneralEvent.AgentNotReadyReasonServiceSignOut,
        InactivityTimeout           =(int)GeneralEvent.AgentNotReadyReasonInactivityTimeout,
        PreBreak                    =(int)GeneralEvent.AgentNotReadyReasonPreBreak,
        PreLogout                    =(int)GeneralEvent.AgentNotReadyReasonPreLogout,
        WorkForceBreak               =(int)GeneralEvent.AgentNotReadyReasonWorkForceBreak,
    }
}
