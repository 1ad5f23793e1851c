/*
 * Declares readiness history for one service: the service, whether its not-ready reason changed,
 * and the previous readiness state, its time, and the previous reason's ID and name.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentServiceReadinessInfo
	{
		IService Service { get; }

		string ServiceName { get; }

		bool ChangedNotReadyReason { get; }

		AgentReadiness PreviousAgentReadinessState { get; }

		DateTime PreviousAgentReadinessStateDate { get; }

		int PreviousNotReadyReasonID { get; }

		string PreviousNotReadyReasonName { get; }
	}
}
