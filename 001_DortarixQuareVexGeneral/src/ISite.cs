/*
 * Read-only site record with an ID, a name, and audio and video prefix strings.
 */
namespace Dortarix.QuareVex.General
{
    public interface ISite
    {
        int SiteID { get; }
        string SiteName { get; }
        string SiteAudioPrefix { get; }
        string SiteVideoPrefix { get; }
    }
}
