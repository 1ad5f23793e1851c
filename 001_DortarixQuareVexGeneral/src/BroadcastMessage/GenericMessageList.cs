/*
 * Serializable page of messages: the total result count, the page index and size, and the items as
 * an array.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]
    public class GenericMessageList<M> where M : Message
    {
        public int TotalResults;
        public int PageIndex;
        public int PageSize;
        public M[] List;
    }
}
