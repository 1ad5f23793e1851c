/*
 * Authentication kind: QuareVex at 0, which is the default, or Windows at 1.
 */
namespace Dortarix.QuareVex.General
{
    public enum UserAuthenticationType
    {
        QuareVex = 0,
        Windows = 1
    }
}
