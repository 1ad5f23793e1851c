/*
 * Splits message data by channel into four lists: Facebook, Twitter, data interactions and e-mail.
 * Each getter returns a List, so callers can change its contents.
 */
using System.Collections.Generic;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface IMessageDataList
    {

        List<IFacebookData> FacebookList { get; }

        List<ITwitterData> TwitterList { get; }

        List<IDataInteractionData> DataInteractions { get; }

        List<IEmailData> EmailList { get; }

    }
}
