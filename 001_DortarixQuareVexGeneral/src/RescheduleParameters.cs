using System;
using System.Text;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Carried as a plain data holder; [Serializable] lets it cross binary serialization or
    /// remoting, so any field type added must also be serializable.
    /// </summary>
    [Serializable]
    public class RescheduleParameters
    {
        public string Address { get; set; }

        //number type
        public int AddressTypeID { get; set; }

        // -1 for unassigned
        public int RequiredAgent { get; set; }

        //p_Mandatory
        public bool Mandatory { get; set; }

        /// <summary>
        /// <para>Valid agent session object. Used to authenticate the user, and identify his location.</para>
        /// <para>Default: null - no authentication.</para>
        /// </summary>
        public IAgentSession AgentSession { get; set; }

        /// <summary>
        /// <para>Timezone the rescheduled datetime is in.</para>
        /// <para>Default: null - rescheduled datetime is given in the caller's time zone.</para>
        /// </summary>
        public TimeZoneInfo RescheduleDateTimezone { get; set; }

        /// <summary>
        /// Removes the current number &amp; inserts a new address.
        /// </summary>
        public bool ReplaceCurrentAddress { get; set; }

        /// <summary>
        /// The defaults below are what a caller gets without setting anything: number type 1,
        /// unassigned agent, mandatory, no session, keep the current number.
        /// </summary>
        public RescheduleParameters()
        {
            Address = null;
            AddressTypeID = 1;
            // -1 marks no required agent; keep this sentinel in step with the comment above.
            RequiredAgent = -1;
            Mandatory = true;
            AgentSession = null;
            ReplaceCurrentAddress = false;
            RescheduleDateTimezone = null;
        }

        /// <summary>
        /// For logging; AgentSession is left out of the text, and null address or time zone prints
        /// "null" rather than throwing.
        /// </summary>
        public override string ToString()
        {
            return new StringBuilder()
                .Append(" Address:").Append(Address ?? "null")
                .Append(" AddressTypeID:").Append(AddressTypeID)
                .Append(" RequiredAgent:").Append(RequiredAgent)
                .Append(" Mandatory:").Append(Mandatory)
                .Append(" ReplaceCurrentAddress:").Append(ReplaceCurrentAddress)
                .Append(" RescheduleDateTimezone:").Append(RescheduleDateTimezone == null ? "null" : RescheduleDateTimezone.ToString())
                .ToString();
        }
    }
}
