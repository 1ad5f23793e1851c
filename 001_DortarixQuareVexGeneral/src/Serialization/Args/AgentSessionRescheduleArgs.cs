/*
 * Holds the parameters of a request to reschedule an agent session to an address at a given date.
 * The constructor takes the two required values and fills defaults for the rest, and every
 * property stays writable so callers can adjust them before passing the object on.
 */
using System;
using System.Text;

namespace Dortarix.QuareVex.General.Serialization.Args
{
    [Serializable]
    public class AgentSessionRescheduleArgs
    {
        /// <summary>
        /// Defaults are no time zone, AddressTypeID 1, no preferred agent, top priority on and the
        /// current address kept; change these through the setters after construction.
        /// </summary>
        public AgentSessionRescheduleArgs(string address, DateTime rescheduleDate)
        {
            Address = address;
            RescheduleDate = rescheduleDate;
            RescheduleDateTimezone = null;
            AddressTypeID = 1;
            PreferedAgent = null;
            TopPriority = true;
            ReplaceCurrentAddress = false;
        }

        public string Address { get; set; }

        public int AddressTypeID { get; set; }

        public DateTime RescheduleDate { get; set; }

        public TimeZoneInfo RescheduleDateTimezone { get; set; }

        public IAgent PreferedAgent { get; set; }

        public bool TopPriority { get; set; }

        public bool ReplaceCurrentAddress { get; set; }

        public override string ToString()
        {
            // A null address, time zone or agent prints as <null>, and the agent is shown only by
            // its AgentID.
            return new StringBuilder()
                .Append("Address:").Append(Address ?? "<null>").Append(", ")
                .Append("RescheduleDate:").Append(RescheduleDate).Append(", ")
                .Append("RescheduleDateTimezone:").Append(RescheduleDateTimezone == null ? "<null>" : RescheduleDateTimezone.ToString()).Append(", ")
                .Append("AddressTypeID:").Append(AddressTypeID).Append(", ")
                .Append("PreferedAgent:").Append(PreferedAgent == null ? "<null>" : PreferedAgent.AgentID.ToString()).Append(", ")
                .Append("TopPriority:").Append(TopPriority).Append(", ")
                .Append("ReplaceCurrentAddress:").Append(ReplaceCurrentAddress).Append(", ")
                .ToString();
        }
    }
}
