/*
 * Declares the event for a change in an agent's login state, carrying the new state, the previous
 * state's time, the agent's services, agent data and allowed actions.
 */
using System;
using System.Collections;

namespace Dortarix.QuareVex.General
{
	public interface IAgentLoggedChangedEventValue : IAgentEventValue, ICommonEventValue
	{
		AgentLogged AgentLoggedState { get; }

		DateTime PreviousStateDate { get; }

		/// <summary>
		/// An untyped IList beside the typed AgentServiceList, so readers must cast its items.
		/// </summary>
		IList AgentServices { get; }

		IAgentServiceList AgentServiceList { get; }

		IAgentData AgentData { get; }

		IAgentCanDo CanDo { get; }
	}
}
