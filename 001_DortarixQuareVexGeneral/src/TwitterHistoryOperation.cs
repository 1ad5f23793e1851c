/*
 * Serializable pairing of a social event with the Twitter object it concerns.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class TwitterHistoryOperation : ITwitterHistoryOperation
    {
        public SocialEvent Operation { get; set; }
        public OneTwitterObject Object { get; set; }
    }
}
