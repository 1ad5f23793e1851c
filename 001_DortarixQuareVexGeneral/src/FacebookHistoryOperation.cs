/*
 * Pairs a SocialEvent value with a OneFacebookObject as two settable properties, with no logic.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class FacebookHistoryOperation : IFacebookHistoryOperation
    {
        public SocialEvent Operation { get; set; }
        public OneFacebookObject Object { get; set; }
    }
}
