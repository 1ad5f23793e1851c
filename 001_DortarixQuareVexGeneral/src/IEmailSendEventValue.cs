/*
 * Email send event value: a send attribute, the parent email's interaction and leg IDs, and a
 * location URL.
 */
namespace Dortarix.QuareVex.General
{


    public interface IEmailSendEventValue : IEmailEventValue, ICommonEventValue
    {
        EmailSendAttribute SendAttribute { get; }
        int ParentEmailInteractionID { get; }
        int ParentEmailInteractionLegID { get; }
        string LocationURL { get; }

    }
}
