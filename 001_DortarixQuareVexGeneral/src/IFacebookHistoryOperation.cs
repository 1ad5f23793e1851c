/*
 * Pairs a OneFacebookObject with the SocialEvent applied to it; both can be set.
 */
namespace Dortarix.QuareVex.General
{
    public interface IFacebookHistoryOperation
    {
        OneFacebookObject Object { get; set; }
        SocialEvent Operation { get; set; }
    }
}
