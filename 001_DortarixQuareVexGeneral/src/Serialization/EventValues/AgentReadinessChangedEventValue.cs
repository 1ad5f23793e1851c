/*
 * Carries a fixed snapshot of one agent's readiness change: the new and global readiness, the
 * not-ready reason, the previous ready date, the site, the agent state and per-service readiness
 * details, all set by the single constructor. It extends AgentServiceEventValue, whose constructor
 * keeps the agent and whose CommonEventValue base stamps the current UTC time, which the
 * constructor then replaces with the supplied state date. ToString puts the base text (date and
 * agent ID) among its own fields and appends a multi-line listing of the per-service entries.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent Readiness Service Changed Event Value
    /// </summary>
    [Serializable]
    public class AgentReadinessChangedEventValue : AgentServiceEventValue, IAgentReadinessChangedEventValue
    {
        /// <summary>
        /// Every field is readonly and set only by the constructor, so an instance never changes
        /// after it is built.
        /// </summary>
        private readonly AgentReadiness agentReadinessState;
        private readonly AgentReadiness globalReadinessState;
        private readonly bool changedReadyState;
        private readonly string notReadyReasonDescription;
        private readonly int notReadyReasonID;
        /// <summary>
        /// Holds DateTime.MinValue when there is no earlier ready date; ToString prints that case
        /// as NULL.
        /// </summary>
        private readonly DateTime previousAgentReadyStateDate;
        /// <summary>
        /// Kept here because the AgentServiceEventValue base, unlike AgentEventValue, stores no
        /// site ID.
        /// </summary>
        private readonly int agentSiteID;
        /// <summary>
        /// The caller's array is kept by reference and may hold null entries, which ToString prints
        /// as ! NULL !.
        /// </summary>
        private readonly IAgentServiceReadinessInfo[] agentReadinessServiceInfo;
        private readonly AgentState agentState;
        private readonly DateTime agentStateDate;
        /// <summary>
        /// Zero when the caller omits the last constructor argument.
        /// </summary>
        private readonly int secondsUntilReadyIsAvailable;

        /// <summary>
        /// Constructor updated with secondsUntilReadyIsAvailable for back compatibility
        /// </summary>
        /// <param name="agent"></param>        
        /// <param name="agentReadinessState"></param>
        /// <param name="globalReadinessState"></param>
        /// <param name="changedReadyState"></param>
        /// <param name="notReadyReasonID"></param>
        /// <param name="notReadyReasonDescription"></param>
        /// <param name="previousAgentReadyStateDate"></param>
        /// <param name="agentSiteID"></param>
        /// <param name="stateDate"></param>
        /// <param name="agentServiceReadinessInfo"></param>
        /// <param name="agentState"></param>
        /// <param name="agentStateDate"></param>
        /// <param name="secondsUntilReadyIsAvailable"> secondsUntilReadyIsAvailable </param>
        public AgentReadinessChangedEventValue(IAgent agent, AgentReadiness agentReadinessState, AgentReadiness globalReadinessState,
            bool changedReadyState, int notReadyReasonID, string notReadyReasonDescription,
            DateTime previousAgentReadyStateDate, int agentSiteID, DateTime stateDate, IAgentServiceReadinessInfo[] agentServiceReadinessInfo, AgentState agentState, DateTime agentStateDate, int secondsUntilReadyIsAvailable = 0)
            : base(agent)
        {
            this.agentReadinessState = agentReadinessState;
            this.globalReadinessState = globalReadinessState;
            this.changedReadyState = changedReadyState;
            this.notReadyReasonID = notReadyReasonID;
            this.notReadyReasonDescription = notReadyReasonDescription;
            this.previousAgentReadyStateDate = previousAgentReadyStateDate;
            // Overwrites the UtcNow stamp set by the CommonEventValue constructor, so the event
            // carries the state date rather than the time it was built.
            UTCOperationDate = stateDate;
            this.agentSiteID = agentSiteID;
            this.agentReadinessServiceInfo = agentServiceReadinessInfo;
            this.agentState = agentState;
            this.agentStateDate = agentStateDate;
            this.secondsUntilReadyIsAvailable = secondsUntilReadyIsAvailable;
        }

        /// <summary>
        /// Gets AgentReadinessState
        /// </summary>
        public AgentReadiness AgentReadinessState
        {
            // DebuggerStepThrough makes the debugger step over this getter; the other getters here
            // use it the same way.
            [System.Diagnostics.DebuggerStepThrough()]
            get { return agentReadinessState; }
        }

        /// <summary>
        /// Gets GlobalReadinessState
        /// </summary>
        public AgentReadiness GlobalReadinessState
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return globalReadinessState; }
        }

        /// <summary>
        /// Gets ChangedReadyState
        /// </summary>
        public bool ChangedReadyState
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return this.changedReadyState; }
        }

        /// <summary>
        /// Gets NotReadyReasonID
        /// </summary>
        public int NotReadyReasonID
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return notReadyReasonID; }
        }

        /// <summary>
        /// Gets NotReadyReasonDescription
        /// </summary>
        public string NotReadyReasonDescription
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return notReadyReasonDescription; }
        }

        /// <summary>
        /// Gets PreviousAgentReadyStateDate
        /// </summary>
        public DateTime PreviousAgentReadyStateDate
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return previousAgentReadyStateDate; }
        }

        /// <summary>
        /// Gets AgentSiteID
        /// </summary>
        public int AgentSiteID
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return agentSiteID; }
        }

        /// <summary>
        /// Gets AgentReadinessServiceInfo
        /// </summary>
        ///         
        public IAgentServiceReadinessInfo[] GetAgentServiceReadinessInfo()
        {
            // Returns the stored array itself, not a copy, so changes to its elements are seen by
            // every holder of this event; the result is null when none was given.
            return agentReadinessServiceInfo;
        }

        /// <summary>
        /// Gets an AgentState
        /// </summary>
        public AgentState AgentState
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return agentState; }
        }

        /// <summary>
        /// Gets an AgentStateDate
        /// </summary>
        public DateTime AgentStateDate
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return agentStateDate; }
        }

        /// <summary>
        /// Gets SecondsUntilReadyIsAvailable
        /// </summary>
        public int SecondsUntilReadyIsAvailable
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return secondsUntilReadyIsAvailable; }
        }

        /// <summary>
        /// Returns a string representation of the current object
        /// </summary>
        /// <returns>string representation of the current object</returns>
        public override string ToString()
        {
            IAgentServiceReadinessInfo[] agentNotReadinessInfo = GetAgentServiceReadinessInfo();
            // Stays null when there is no info array, which the return line turns into EMPTY.
            string sInfo = null;
            if (agentNotReadinessInfo != null)
            {
                sInfo = "Services:" + Environment.NewLine;
                int count = agentNotReadinessInfo.Length;

                for (int i = 0; i < count; i++)
                {
                    // Padding an empty string to five characters gives five spaces of indent
                    // before each entry.
                    sInfo = sInfo + String.Empty.PadRight(5);

                    if (agentNotReadinessInfo[i] != null)
                        sInfo = sInfo + agentNotReadinessInfo[i];
                    else
                        sInfo = sInfo + "! NULL !";

                    // Newlines go between entries only, so the listing ends without one; for two
                    // entries with the second null it reads Services:, then five spaces and the
                    // first entry's text, then five spaces and ! NULL !. An empty array leaves
                    // just Services: and a newline.
                    if (i != count - 1) sInfo = sInfo + Environment.NewLine;
                }
            }

            // base.ToString gives the UTC operation date followed by , A: and the agent ID, so
            // Agent must not be null here.
            return "-> AGENT SERVICE ( " + AgentReadinessState + " ) " + base.ToString()
             + " NRR:" + NotReadyReasonID + " ChangedReadyState:" + ChangedReadyState.ToString()
            + " GlobalReadinessState:" + GlobalReadinessState
            + " PreviousAgentReadyStateDate:" + (PreviousAgentReadyStateDate != DateTime.MinValue ? PreviousAgentReadyStateDate.ToString() : "NULL")
            + " ASITE:" + AgentSiteID
            + " AST:" + AgentState + " " + this.agentStateDate + " " + (sInfo != null ? sInfo : "EMPTY");
        }
    }
}
