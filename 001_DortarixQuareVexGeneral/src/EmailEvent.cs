/*
 * Email lifecycle events, each taking its number from the matching GeneralEvent member.
 */
namespace Dortarix.QuareVex.General
{
    public enum EmailEvent
    {
        Receive = (int)GeneralEvent.EmailReceive,
        Send = (int)GeneralEvent.EmailSend,
        Done = (int)GeneralEvent.EmailDone,
        Cancel = (int)GeneralEvent.EmailCancel,
        Reject = (int)GeneralEvent.EmailReject
    }

}
