/*
 * Roles a media server can take, numbered 100 to 103.
 */
namespace Dortarix.QuareVex.General
{
    public enum MediaServerType
    {
        MediaServer = 100,
        RecordingServer = 101,
        ListenInServer = 102,
        ConferenceServer = 103
    }
}
