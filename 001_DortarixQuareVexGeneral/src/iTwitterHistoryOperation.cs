/*
 * Settable pair of a Twitter object and the social event applied to it.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public interface ITwitterHistoryOperation
    {
        OneTwitterObject Object { get; set; }
        SocialEvent Operation { get; set; }
    }
}
