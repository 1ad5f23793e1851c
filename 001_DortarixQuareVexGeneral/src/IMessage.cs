/*
 * Describes a message as an interaction leg: arrival time, sender and recipient in raw, address
 * and display-name forms, URI, IP version, component and display URLs. Most lifecycle operations
 * take a RemoteCallBackHandler and a state object and return void, so their outcome reaches the
 * caller through the callback. Deliver, Unshelve and Clone return an IMessage instead.
 */
using System;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Shelf;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{

    public interface IMessage : IInteractionLeg
    {

        DateTime ArrivalDate { get; }

        string From { get; }

        string FromAddress { get; }

        string FromDisplayName { get; }

        string To { get; }

        string ToAddress { get; }

        string ToDisplayName { get; }

        string Uri { get; }

        IPVersion IPVersion { get; }

        IComponent MessageComponent { get; }

        string BaseDisplayURL { get; }

        string DisplayURL { get; }

        int TransferredFrom { get; }
        
        /// <summary>
        /// Marked Obsolete without error, so calls still compile with a warning. The next overload
        /// adds an acceptTimeout int.
        /// </summary>
        [Obsolete]
        IMessage Deliver(RemoteCallBackHandler cb, object state);

        IMessage Deliver(RemoteCallBackHandler cb, object state, int acceptTimeout);

        void Enqueue(RemoteCallBackHandler cb, object state);

        void Reject(RemoteCallBackHandler cb, object state);

        void Accept(RemoteCallBackHandler cb, object state);

        void Cancel(RemoteCallBackHandler cb, object state);

        void Done(RemoteCallBackHandler cb, object state);

        void Shelve(RemoteCallBackHandler cb, object state);

        void Transfer(RemoteCallBackHandler cb, object state, IService service);

        IMessage Clone();

        IMessage Unshelve(RemoteCallBackHandler cb, object state);

    }

}
