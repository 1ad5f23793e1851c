/*
 * A serializable page of extended messages that can be turned into a plain message page.
 */
using System;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    [Serializable]
    public class ExtendedMessageList : GenericMessageList<ExtendedMessage>
    {
        /// <summary>
        /// Copies the three paging fields and assigns the same array by reference through array
        /// covariance. The delivery details stay on the elements but are typed as Message.
        /// </summary>
        public MessageList ConvertToMessageList()
        {
           return new MessageList
           {
               TotalResults = TotalResults,
               PageIndex=PageIndex,
               PageSize=PageSize,
               List=List
           };
        }

    }


}
