/*
 * Twenty-three parameterless bool methods, one per call operation from Deliver to Accept, reached
 * from call events through ICallControlStateChangedEventValue.CanDo. Checks for dialing and for
 * the device's own supervisor help sit on IDevice instead.
 */
namespace Dortarix.QuareVex.General
{
    public interface ICanDo
    {
        bool CanDoDeliver();
		bool CanDoOverflow();
		bool CanDoPark();
		bool CanDoSpeak();
		bool CanDoGetSpeechResponse();
		bool CanDoSendInstantMessage();
		bool CanDoRefer();
		bool CanDoReject();
		bool CanDoHangup();
		bool CanDoHold();
		bool CanDoRetrieve();
		bool CanDoExtend();
		bool CanDoTransfer();
		bool CanDoAlternate();
		bool CanDoConference();
		bool CanDoBlindTransfer();
		bool CanDoCancelPredictive();
		bool CanDoSupervisorHelp();
        bool CanDoListenIn();
        bool CanDoStartRecord();
        bool CanDoStopRecord();
        bool CanDoShelve();
        bool CanDoAccept();
    }

}
