/*
 * Serializable filter for broadcast messages. It has search text, per-category and
 * expired/not-expired switches, and expiration and sent date ranges. By default every switch is
 * true and each range spans DateTime.MinValue to MaxValue.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]
    public class MessageFilter
    {
        public string Text;
        public bool Information = true;
        public bool Warning = true;
        public bool Critical = true;
        public bool Expired = true;
        public bool NotExpired = true;
        public DateTime ExpirationStartDate = DateTime.MinValue;
        public DateTime ExpirationEndDate = DateTime.MaxValue;
        public DateTime SentStartDate = DateTime.MinValue;
        public DateTime SentEndDate = DateTime.MaxValue;

    }
}
