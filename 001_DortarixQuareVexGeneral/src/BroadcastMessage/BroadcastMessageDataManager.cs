/*
 * Enumerations for broadcast messaging: the status of a message, its category, and the kind of
 * entity it is addressed to, each numbered from zero.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.BroadcastMessage
{
    public enum MessageStatus
    {
        /// <summary>
        /// Pending is zero, so an unassigned MessageStatus reads as Pending.
        /// </summary>
        Pending = 0,
        Received = 1,
        Error = 2,
    }

    public enum MessageCategoryType
    {
        Information = 0,
        Warning = 1,
        Critical = 2
    }

    public enum DestinationEntityType
    {
        Agent = 0,
        Team = 1,
        Service = 2,
        AllAgents = 3,
        AllServices = 4,
        AllTeams = 5
    }
}
