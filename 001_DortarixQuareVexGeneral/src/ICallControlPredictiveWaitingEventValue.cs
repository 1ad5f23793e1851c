/*
 * Predictive waiting event value that adds only an OutcomeReasons code.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlPredictiveWaitingEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
		OutcomeReasons OutcomeReasonID{ get; }
	}
}
