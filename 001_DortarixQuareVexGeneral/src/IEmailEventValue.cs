/*
 * Base email event value: the IEmail itself plus sender and recipient strings, a date, interaction
 * and leg IDs and a session type.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public interface IEmailEventValue : ICommonEventValue
    {
        IEmail Email { get; }

        string Sender { get; }
        string From { get; }
        string To { get; }
        string Cc { get; }
        string Bcc { get; }
        DateTime Date { get; }
        int InteractionId { get; }
        int InteractionLegId { get; }
        SessionType SessionType { get; }
    }
}
