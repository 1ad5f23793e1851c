/*
 * Predictive end event value carrying only an OutcomeReasons code and the FinalSegment flag beyond
 * the shared fields.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlPredictiveEndEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
		OutcomeReasons OutcomeReasonID { get; }
        bool FinalSegment { get; }			
	}
}
