/*
 * Declares an agent readiness change event: per-service and global readiness, the not-ready
 * reason, the previous state time, per-service readiness details, the agent state and the seconds
 * left before Ready becomes available.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentReadinessChangedEventValue : IAgentServiceEventValue, ICommonEventValue
	{
		AgentReadiness AgentReadinessState { get; }

		AgentReadiness GlobalReadinessState { get; }

		bool ChangedReadyState { get; }

		int NotReadyReasonID { get; }

		string NotReadyReasonDescription { get; }

		DateTime PreviousAgentReadyStateDate { get; }

		/// <summary>
		/// This interface does not inherit IAgentEventValue, so it declares its own AgentSiteID.
		/// </summary>
		int AgentSiteID { get; }

		IAgentServiceReadinessInfo[] GetAgentServiceReadinessInfo();

		AgentState AgentState { get; }

		DateTime AgentStateDate { get; }

		int SecondsUntilReadyIsAvailable { get; }
	}
}
