/*
 * A serializable broadcast message that also carries, for each user ID, that user's delivery
 * status.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]
    public class ExtendedMessage : Message
    {
        [Serializable]
        public class DeliverInfo
        {
            public int UserID { get; set; }
            public MessageStatus DeliverStatus { get; set; }
        }

        public DeliverInfo[] DeliverStatus { get; set; }
    }
}
