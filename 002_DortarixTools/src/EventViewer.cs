using System;
using System.Diagnostics;

namespace Dortarix.Tools
{
    /// <summary>
    /// Writes to the system event log. Writing must never break the caller, so a refused write
    /// (no rights, no event log on the platform) is dropped.
    /// </summary>
    public static class EventViewer
    {
        public static void WriteEntry(string source, string message, EventLogEntryType type)
        {
            WriteEntry(source, message, type, 0, 0);
        }

        public static void WriteEntry(string source, string message, EventLogEntryType type, int eventId, short category)
        {
            try
            {
                EventLog.WriteEntry(source, message, type, eventId, category);
            }
            catch (Exception)
            {
            }
        }
    }
}
