/*
 * Fetches a message by interaction ID and leg ID, optionally together with message data, and
 * checks SMTP or IMAP settings held in email data.
 */
namespace Dortarix.QuareVex.General
{
    public interface ISocialControl
    {
        IMessage GetMessage(int interactionID, int interactionLegID);
        IMessage GetMessage(int interactionID, int interactionLegID, IMessageData messageData);
        bool ValidateSMTP(IEmailData emailData);
        bool ValidateIMAP(IEmailData emailData);
    }
}
