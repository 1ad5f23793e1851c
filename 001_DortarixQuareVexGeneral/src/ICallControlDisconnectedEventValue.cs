/*
 * Read-only disconnect event value: the shared call state-change fields plus an outcome reason,
 * integer SIP and ISDN reasons, local SIP call ID, segment and recording details.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlDisconnectedEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
		OutcomeReasons OutcomeReasonID { get; }
		int SIPReason { get; }
		int ISDNReason { get; }
        string LocalSIPCallID { get; }
        bool FinalSegment { get; }
        string RecordFileNameList { get; }
        int AgentSiteID { get; }
        string ExtendingSIPAddress { get; }
	}
}
