/*
 * Supervisor event value carrying the readiness state and the DateTime of the previous readiness
 * state.
 */
using System;

namespace Dortarix.QuareVex.General
{
	public interface ISupervisorReadinessChangedEventValue: ISupervisorEventValue, ICommonEventValue
	{
		SupervisorReadiness SupervisorReadyForHelpState { get; }
		DateTime PreviousSupervisorReadyForHelpStateDate { get; }
	}
}
