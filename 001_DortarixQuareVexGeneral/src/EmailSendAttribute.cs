/*
 * Ways an email can be sent, from reply and forward to transfer and new, each numbered from
 * GeneralEvent.
 */
namespace Dortarix.QuareVex.General
{
    public enum EmailSendAttribute
    {
		Default			= (int)GeneralEvent.EmailSendDefault,
		Reply			= (int)GeneralEvent.EmailSendReply,
		ReplyAll		= (int)GeneralEvent.EmailSendReplyAll,
		Forward			= (int)GeneralEvent.EmailSendForward,
        Transfer        = (int)GeneralEvent.EmailSendTransfer,
        New             = (int)GeneralEvent.EmailSendNew
	}
}
