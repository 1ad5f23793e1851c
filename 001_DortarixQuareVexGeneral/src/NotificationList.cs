using System;
using System.Data;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Contact state notifications, as the list management web service sends them.
    /// </summary>
    [Serializable]
    public class NotificationList : DataSet
    {
        public NotificationList()
        {
            DataSetName = "NotificationList";
        }

        protected NotificationList(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
