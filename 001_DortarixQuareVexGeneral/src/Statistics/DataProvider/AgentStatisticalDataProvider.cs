/*
 * Declares the agent-level statistics data provider: it builds on CommonStatisticalDataProvider,
 * tags itself with the AgentSDPDT table type, and adds the agent-specific SDPVariable values to
 * what the base accepts. GetValidVariables returns the base dictionary plus 38 agent entries, each
 * mapped to true. CheckVariable answers true for those same 38 and passes every other variable to
 * the base check. The two lists match entry for entry, so adding a variable to one without the
 * other makes it offered but rejected, or accepted but never offered.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>Agent Statistical Data Provider object</summary>
    [Serializable]
    public class AgentStatisticalDataProvider : CommonStatisticalDataProvider
    {
        /// <summary>Constructor</summary>
        public AgentStatisticalDataProvider()
            : base(SDPDataTableType.AgentSDPDT)
        {
        }

        /// <summary>Add valid variables to get from statistics service</summary>        
        /// <returns>Dictionary with valid SDPVariables</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // The dictionary comes back from the base already holding the common variables; the
            // agent entries are added onto that same instance, which is then returned.
            Dictionary<SDPVariable, bool> list = base.GetValidVariables();
            // Dictionary.Add throws ArgumentException on a key that is already present. A variable
            // the base already lists, or one repeated below, makes the whole call fail, so each
            // variable must be added only once across base and derived levels.
            list.Add(SDPVariable.AgentExtension, true);
            list.Add(SDPVariable.AgentInteraction, true);
            list.Add(SDPVariable.AgentState, true);
            list.Add(SDPVariable.AgentStateTime, true);
            list.Add(SDPVariable.AgentSignedState, true);
            list.Add(SDPVariable.AgentSignedStateTime, true);
            list.Add(SDPVariable.AgentReadinessState, true);
            list.Add(SDPVariable.AgentReadinessStateTime, true);
            list.Add(SDPVariable.AgentNotReadyReason, true);
            list.Add(SDPVariable.AgentNotReadyReasonTime, true);
            list.Add(SDPVariable.AgentLoggedState, true);
            list.Add(SDPVariable.AgentLoggedStateTime, true);
            list.Add(SDPVariable.InteractionsAbandonedTotal, true);
            list.Add(SDPVariable.InteractionsRejectedTotal, true);
            list.Add(SDPVariable.InteractionsCancelledTotal, true);
            list.Add(SDPVariable.LoginTimeTotal, true);
            list.Add(SDPVariable.LoginTimeMax, true);
            list.Add(SDPVariable.LoginTimeAvg, true);
            list.Add(SDPVariable.LoginTimeCount, true);
            list.Add(SDPVariable.InteractionType, true);
            list.Add(SDPVariable.ServiceName, true);
            list.Add(SDPVariable.AgentSiteID, true);
            list.Add(SDPVariable.AgentSiteName, true);
            list.Add(SDPVariable.PreviewTimeTotal, true);
            list.Add(SDPVariable.PreviewTimeMax, true);
            list.Add(SDPVariable.PreviewTimeAvg, true);
            list.Add(SDPVariable.PreviewTimeCount, true);

            list.Add(SDPVariable.ReadyOnStartedPredictiveServices, true);
            list.Add(SDPVariable.ReadyOnStartedOutboundServices, true);
            list.Add(SDPVariable.AgentWorkstationID, true);
            list.Add(SDPVariable.AgentWorkstationName, true);
            list.Add(SDPVariable.AgentWorkstationDomainName, true);
            list.Add(SDPVariable.ActiveSessionsCount, true);
            list.Add(SDPVariable.ActiveSessionsAudioVideoCount, true);
            list.Add(SDPVariable.BusinessOutcomesCount, true);
            list.Add(SDPVariable.ServiceID, true);

            list.Add(SDPVariable.ActiveSessionsEMailCount, true);
            list.Add(SDPVariable.ActiveSessionsIMCount, true);

            return list;
        }

        /// <summary>Check if the variable is valid</summary>
        /// <param name="variable">Statistics data provider variable</param>
        /// <returns>True if i'is a valid variable</returns>
        protected override bool CheckVariable(SDPVariable variable)
        {
            // Every agent case falls through to the single return true below. The case order has
            // no effect; it only needs to cover the same set that GetValidVariables adds.
            switch (variable)
            {
                case SDPVariable.AgentExtension:
                case SDPVariable.AgentInteraction:
                case SDPVariable.AgentState:
                case SDPVariable.AgentStateTime:
                case SDPVariable.AgentLoggedState:
                case SDPVariable.AgentLoggedStateTime:
                case SDPVariable.AgentSignedState:
                case SDPVariable.AgentSignedStateTime:
                case SDPVariable.AgentReadinessState:
                case SDPVariable.AgentReadinessStateTime:
                case SDPVariable.AgentNotReadyReason:
                case SDPVariable.AgentNotReadyReasonTime:
                case SDPVariable.InteractionType:
                case SDPVariable.ServiceName:
                case SDPVariable.AgentSiteID:
                case SDPVariable.AgentSiteName:
                case SDPVariable.LoginTimeTotal:
                case SDPVariable.LoginTimeMax:
                case SDPVariable.LoginTimeAvg:
                case SDPVariable.LoginTimeCount:
                case SDPVariable.InteractionsAbandonedTotal:
                case SDPVariable.InteractionsRejectedTotal:
                case SDPVariable.InteractionsCancelledTotal:
                case SDPVariable.PreviewTimeTotal:
                case SDPVariable.PreviewTimeMax:
                case SDPVariable.PreviewTimeAvg:
                case SDPVariable.PreviewTimeCount:

                case SDPVariable.ActiveSessionsCount:
                case SDPVariable.ActiveSessionsAudioVideoCount:
                case SDPVariable.ReadyOnStartedPredictiveServices:
                case SDPVariable.AgentWorkstationID:
                case SDPVariable.AgentWorkstationName:
                case SDPVariable.AgentWorkstationDomainName:
                case SDPVariable.ReadyOnStartedOutboundServices:

                case SDPVariable.ActiveSessionsEMailCount:
                case SDPVariable.ActiveSessionsIMCount:

                case SDPVariable.BusinessOutcomesCount:

                case SDPVariable.ServiceID:
                    return true;

                default:
                    {
                        // Anything not listed above is judged by the base class. This keeps the
                        // common variables valid for agent queries, while unknown variables get
                        // whatever answer the base gives.
                        return base.CheckVariable(variable);
                    }
            }
        }
    }
}
