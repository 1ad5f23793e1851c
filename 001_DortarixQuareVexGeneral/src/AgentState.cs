/*
 * States an agent can be in, each numbered by casting the matching GeneralEvent member.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentState
	{
		Idle		=(int)GeneralEvent.AgentStateIdle,
		Reserved	=(int)GeneralEvent.AgentStateReserved,
		Previewing	=(int)GeneralEvent.AgentStatePreviewing,
		Busy		=(int)GeneralEvent.AgentStateBusy,
		Wrapup		=(int)GeneralEvent.AgentStateWrapup,
		None		=(int)GeneralEvent.AgentStateNone
    }
}
