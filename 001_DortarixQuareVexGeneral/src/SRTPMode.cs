/*
 * Declares an enum with no named members, so every value needs an explicit cast.
 */
namespace Dortarix.QuareVex.General
{
    public enum SRTPMode
    {
    }
}
