/*
 * Serializable broadcast message with its ID, sender name, body, category, and its sent and expiry
 * times.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]
    public class Message
    {
        public int MessageID;
        public string SenderName;
        public string Body;
        public MessageCategoryType Category;
        public DateTime ExpireDate;
        public DateTime SentDate;
    }
}
