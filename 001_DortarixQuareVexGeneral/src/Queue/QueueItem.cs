/*
 * Serializable data carriers for queue listings. QueueItem describes one queued session,
 * QueueItemCanDo wraps the operation flags allowed on it, and QueueList holds one page of items
 * together with the total count and the page position.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Queue
{
    [Serializable]
    public class QueueItem
    {
        public int SessionID { get; set; }
        public DateTime EnqueueDate { get; set; }
        public int ServiceID { get; set; }
        public string Contact { get; set; }
        public InteractionMediaType MediaType { get; set; }
        public string ServiceName { get; set; }
        public QueueItemCanDo CanDo { get; set; }
        public string Subject { get; set; }
    }

    [Serializable]
    public class QueueItemCanDo
    {
        /// <summary>
        /// Flag set of allowed operations. Several bits may be combined in it.
        /// </summary>
        QueueItemOperationType canDo;

        public QueueItemCanDo(QueueItemOperationType canDo)
        {
            this.canDo = canDo;
        }

        public bool CanDoPickup()
        {
            // True when the Pickup bit is among the stored flags, whatever other operations are
            // also set.
            return ((canDo & QueueItemOperationType.Pickup) != 0);
        }
    }
    [Serializable]
    public class QueueList
    {
        /// <summary>
        /// The count over all pages. List holds only the current page.
        /// </summary>
        public int TotalResults;
        public int PageIndex;
        public int PageSize;
        public QueueItem[] List;
    }

}
