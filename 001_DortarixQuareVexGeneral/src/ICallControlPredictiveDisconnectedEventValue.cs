/*
 * Predictive disconnect value: outcome reason, SIP and ISDN integer reasons and FinalSegment, with
 * no SIP call IDs or recordings.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlPredictiveDisconnectedEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
		OutcomeReasons OutcomeReasonID { get; }
		int SIPReason { get; }
		int ISDNReason { get; }
        bool FinalSegment { get; }	
	}
}
