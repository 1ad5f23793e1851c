using System;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Shelf;

using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// the QueueContext.
    /// </summary>
    public interface IQueueContext
    {
        /// <summary>
        /// the Priority.
        /// </summary>
        double Priority { get; set; }

        /// <summary>
        /// the Required Agent ID.
        /// </summary>
        int RequiredAgentID { get; set; }

        /// <summary>
        /// the Skills List.
        /// </summary>
        ISessionSkillList Skills { get; set; }

        /// <summary>
        /// the Cascade Order.
        /// </summary>
        string CascadeOrder { get; set; }

        /// <summary>
        /// the SiteID.
        /// </summary>
        int SiteID { get; set; }

        /// <summary>
        /// the Agent Extension.
        /// </summary>
        string AgentExtension { get; set; }

        /// <summary>
        /// Indicates if the session must not have early media
        /// </summary>
        bool NoEarlyMedia { get; set; }

        /// <summary>
        /// the Reschedule Date.
        /// </summary>
        Nullable<DateTime> RescheduleDate { get; set; }

        /// <summary>
        /// the TSL Value.
        /// </summary>
        Nullable<int> TSLValue { get; set; }

        /// <summary>
        /// the list priority.
        /// </summary>
        Int16 ListPriority { get; set; }
    }
}
