/*
 * Serializable set of criteria for listing queue items: contact, service, media type and subject.
 * The numeric fields use the sentinels ALL (-2) and NONE (-1).
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Dortarix.QuareVex.General.Queue
{
    [Serializable]
    public class QueueFilter
    {
        public const int ALL = -2;
        public const int NONE = -1;

        public string Contact { get; set; }
        public int ServiceID { get; set; }
        public int MediaType { get; set; }
        public string Subject { get; set; }

        public QueueFilter()
        {
            Contact = null;
            // A new filter starts with both numeric criteria set to ALL and both text criteria
            // null.
            ServiceID = QueueFilter.ALL;
            MediaType = QueueFilter.ALL;
            Subject = null;
        }

        public string ToString()
        {
            // A new filter prints as "SR:-2 MT:-2 Contact: Subject:", because a null string
            // appends nothing.
            return (new StringBuilder("SR:")).Append(ServiceID).Append(" ").Append("MT:").Append(MediaType).Append(" Contact:").Append(Contact).Append(" Subject:").Append(Subject).ToString();
        }
    }
}
