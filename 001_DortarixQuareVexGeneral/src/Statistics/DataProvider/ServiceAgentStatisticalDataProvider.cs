/*
 * Declares the agent-level statistic variables that a combined data provider may query, on top of
 * whatever the base combined provider allows. GetValidVariables builds the full set that
 * SetSDPVariableAll installs. CheckVariable gates each single or list change made through
 * SetSDPVariable and SetSDPVariableList. Both methods hold the same sixteen variables and must be
 * edited together, or a variable could arrive through the all-at-once path yet be refused one by
 * one. Both constructors mark the provider as combined.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Service agent statistics.
    /// </summary>
    [Serializable()]
    #pragma warning disable CA1711
    public class ServiceAgentStatisticalDataProvider: CombinedStatisticalDataProvider
    #pragma warning restore CA1711
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ServiceAgentStatisticalDataProvider(): base (SDPDataTableType.ServiceAgentSDPDT)
        {
            // This runs after every base constructor, including the StatisticalDataProvider one
            // that sets the flag to false, so the value set here is the one that stays.
            IsCombinedSDP = true;
        }

        /// <summary>
        /// Constructor with SDP type parameter.
        /// </summary>
        public ServiceAgentStatisticalDataProvider(SDPDataTableType type): base (type)
        {
            // Same combined flag as the default constructor; only the table type passed to the
            // base differs.
            IsCombinedSDP = true;
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            var validVariables = base.GetValidVariables();

            // Dictionary.Add throws ArgumentException on a key already present, so none of these
            // sixteen may also be in the set that the base returns.
            validVariables.Add(SDPVariable.AgentID, true);
            validVariables.Add(SDPVariable.AgentName, true);
            validVariables.Add(SDPVariable.AgentState, true);
            validVariables.Add(SDPVariable.AgentStateTime, true);
            validVariables.Add(SDPVariable.AgentSignedState, true);
            validVariables.Add(SDPVariable.AgentSignedStateTime, true);
            validVariables.Add(SDPVariable.AgentReadinessState, true);
            validVariables.Add(SDPVariable.AgentReadinessStateTime, true);
            validVariables.Add(SDPVariable.AgentNotReadyReason, true);
            validVariables.Add(SDPVariable.AgentNotReadyReasonTime, true);
            validVariables.Add(SDPVariable.AgentLoggedState, true);
            validVariables.Add(SDPVariable.AgentLoggedStateTime, true);
            validVariables.Add(SDPVariable.InteractionsAbandonedTotal, true);
            validVariables.Add(SDPVariable.AgentInteraction, true);
            validVariables.Add(SDPVariable.ServiceName, true);
            validVariables.Add(SDPVariable.ServiceID, true);

            return validVariables;
        }

        /// <summary>
        /// Checks, if the varable if valid for this type of data provider
        /// </summary>
        /// <param name="variable">variable to check</param>
        /// <returns>true if it is valid</returns>
        protected override bool CheckVariable(SDPVariable variable)
        {
            switch(variable)
            {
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
                case SDPVariable.InteractionsAbandonedTotal:
                case SDPVariable.AgentInteraction:
                case SDPVariable.ServiceName:
                case SDPVariable.AgentName:
                case SDPVariable.AgentID:
                case SDPVariable.ServiceID:
                    return true;

                default:
                    // Any variable that is not agent-specific goes to the base provider's own
                    // check, so the accepted set is this list plus the base one.
                    return base.CheckVariable(variable);
            }
        }
    }
}
