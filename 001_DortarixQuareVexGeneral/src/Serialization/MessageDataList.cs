/*
 * Groups the settings lists for each message channel, plus data interactions, into one
 * serializable container.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Serialization
{
    [Serializable]
    public class MessageDataList : IMessageDataList
    {
        public List<IFacebookData> FacebookList { get; private set; }

        public List<ITwitterData> TwitterList { get; private set; }

        public List<IDataInteractionData> DataInteractions { get; private set; }

        public List<IEmailData> EmailList { get; private set; }

        /// <summary>
        /// Creates all four lists empty, so none is null on a new instance; with private setters,
        /// callers can change the lists' contents but not replace the lists.
        /// </summary>
        public MessageDataList()
        {
            FacebookList = new List<IFacebookData>();
            TwitterList = new List<ITwitterData>();
            DataInteractions = new List<IDataInteractionData>();
            EmailList = new List<IEmailData>();
        }
    }
}
