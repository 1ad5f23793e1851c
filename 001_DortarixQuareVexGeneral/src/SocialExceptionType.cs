/*
 * Social failures: None at zero, then notification type, overload and rate limit.
 */
namespace Dortarix.QuareVex.General
{
    public enum SocialExceptionType
    {
		None = 0,
		InvalidNotificationType = 1,
		Overloaded = 2,
		RateLimitExceeded = 3
    }
}
