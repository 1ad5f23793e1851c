/*
 * Defines the variables a service-level statistics query may request, layered on
 * CommonStatisticalDataProvider. GetValidVariables takes the base dictionary and adds forty-four
 * service variables in these groups: agent counts by state; sign-in, queue, delivered and
 * historical queue times; abandon, overflow and reject totals; outcome counts; and nine
 * service-level formulas split by call, IM and mail. CheckVariable accepts the same forty-four and
 * otherwise defers to the base, so SetSDPVariableAll and the one-by-one setters agree. The inbound
 * and outbound providers reach this class through the type-taking constructor, and they inherit or
 * extend these lists.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Service statistics.
    /// </summary>
    [Serializable()]
    public class ServiceStatisticalDataProvider: CommonStatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ServiceStatisticalDataProvider(): base (SDPDataTableType.ServiceSDPDT)
        {
        }

        /// <summary>
        /// Constructor with SDP type parameter.
        /// </summary>
        public ServiceStatisticalDataProvider(SDPDataTableType type): base (type)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // The outbound provider calls this method first and then Adds its own keys, so
            // whatever is added here becomes part of its base set and must not be repeated there.
            var validVariables = base.GetValidVariables();

            // Add throws ArgumentException on a duplicate key, so none of these may also appear in
            // the common provider's list or be added twice here.
            validVariables.Add(SDPVariable.AgentsAvailableCount, true);
            validVariables.Add(SDPVariable.AgentsLoggedCount, true);
            validVariables.Add(SDPVariable.AgentsNotReadyCount, true);
            validVariables.Add(SDPVariable.AgentsReadyCount, true);
            validVariables.Add(SDPVariable.AgentsIdleCount, true);
            validVariables.Add(SDPVariable.AgentsBusyCount, true);
            validVariables.Add(SDPVariable.AgentsPreviewingCount, true);
            validVariables.Add(SDPVariable.AgentsReservedCount, true);
            validVariables.Add(SDPVariable.AgentsWrapupCount, true);
            validVariables.Add(SDPVariable.AgentsSignedInCount, true);
            validVariables.Add(SDPVariable.AgentAllocationRatio, true);
            validVariables.Add(SDPVariable.BusinessOutcomesCount, true);
            validVariables.Add(SDPVariable.MediaOutcomesCount, true);
            validVariables.Add(SDPVariable.SignInTimeTotal, true);
            validVariables.Add(SDPVariable.SignInTimeMax, true);
            validVariables.Add(SDPVariable.SignInTimeAvg, true);
            validVariables.Add(SDPVariable.SignInTimeCount, true);
            validVariables.Add(SDPVariable.ServiceState, true);
            validVariables.Add(SDPVariable.QueueTimeTotal, true);
            validVariables.Add(SDPVariable.QueueTimeMax, true);
            validVariables.Add(SDPVariable.QueueTimeAvg, true);
            validVariables.Add(SDPVariable.QueueLength, true);
            validVariables.Add(SDPVariable.QueueTimeExpected, true);
            // The agent, site and team providers each list InteractionsAbandonedTotal on their
            // own, so removing it here affects only service queries and the inbound and outbound
            // providers built on this class.
            validVariables.Add(SDPVariable.InteractionsAbandonedTotal, true);
            validVariables.Add(SDPVariable.InteractionsOverflowedTotal, true);
            validVariables.Add(SDPVariable.InteractionsRejectedTotal, true);
            validVariables.Add(SDPVariable.DeliveredQueueTimeTotal, true);
            validVariables.Add(SDPVariable.DeliveredQueueTimeMax, true);
            validVariables.Add(SDPVariable.DeliveredQueueTimeAvg, true);
            validVariables.Add(SDPVariable.DeliveredQueueTimeCount, true);
            validVariables.Add(SDPVariable.HistoricalQueueTimeAvg, true);
            validVariables.Add(SDPVariable.HistoricalQueueTimeTotal, true);
            validVariables.Add(SDPVariable.HistoricalQueueTimeMax, true);
            validVariables.Add(SDPVariable.HistoricalQueueTimeCount, true);
            // These are nine service-level variables, three formulas each for call, IM and mail. A
            // new formula must be added here and in CheckVariable, or SetSDPVariable would refuse
            // a variable that SetSDPVariableAll includes.
            validVariables.Add(SDPVariable.ServiceLevelCallFormula1, true);
            validVariables.Add(SDPVariable.ServiceLevelCallFormula2, true);
            validVariables.Add(SDPVariable.ServiceLevelCallFormula3, true);
            validVariables.Add(SDPVariable.ServiceLevelIMFormula1, true);
            validVariables.Add(SDPVariable.ServiceLevelIMFormula2, true);
            validVariables.Add(SDPVariable.ServiceLevelIMFormula3, true);
            validVariables.Add(SDPVariable.ServiceLevelMailFormula1, true);
            validVariables.Add(SDPVariable.ServiceLevelMailFormula2, true);
            validVariables.Add(SDPVariable.ServiceLevelMailFormula3, true);
            validVariables.Add(SDPVariable.EnqueuedTimeMax, true);

            // The returned dictionary is what SetSDPVariableAll(true) assigns as
            // DataProviderVariables, and it replaces any earlier selection as a whole.
            return validVariables;
        }

        /// <summary>
        /// Checks, if the varable if valid for this type of data provider
        /// </summary>
        /// <param name="variable">variable to check</param>
        /// <returns>true if it is valid</returns>
        protected override bool CheckVariable(SDPVariable variable)
        {
            // The cases hold the same set as GetValidVariables in a different order; for example,
            // AgentAllocationRatio matches here and returns true without consulting the base.
            switch(variable)
            {
                case SDPVariable.AgentsLoggedCount:
                case SDPVariable.AgentsReadyCount:
                case SDPVariable.AgentsNotReadyCount:
                case SDPVariable.AgentsSignedInCount:
                case SDPVariable.AgentsAvailableCount:
                case SDPVariable.AgentsIdleCount:
                case SDPVariable.AgentsBusyCount:
                case SDPVariable.AgentsWrapupCount:
                case SDPVariable.AgentsPreviewingCount:
                case SDPVariable.AgentsReservedCount:
                case SDPVariable.SignInTimeTotal:
                case SDPVariable.SignInTimeMax:
                case SDPVariable.SignInTimeAvg:
                case SDPVariable.SignInTimeCount:
                case SDPVariable.QueueTimeTotal:
                case SDPVariable.QueueTimeMax:
                case SDPVariable.QueueLength:
                case SDPVariable.QueueTimeAvg:
                case SDPVariable.QueueTimeExpected:
                case SDPVariable.ServiceLevelCallFormula1:
                case SDPVariable.ServiceLevelCallFormula2:
                case SDPVariable.ServiceLevelCallFormula3:
                case SDPVariable.ServiceLevelMailFormula1:
                case SDPVariable.ServiceLevelMailFormula2:
                case SDPVariable.ServiceLevelMailFormula3:
                case SDPVariable.ServiceLevelIMFormula1:
                case SDPVariable.ServiceLevelIMFormula2:
                case SDPVariable.ServiceLevelIMFormula3:
                case SDPVariable.InteractionsAbandonedTotal:
                case SDPVariable.InteractionsRejectedTotal:
                case SDPVariable.InteractionsOverflowedTotal:
                case SDPVariable.BusinessOutcomesCount:
                case SDPVariable.MediaOutcomesCount:
                case SDPVariable.AgentAllocationRatio:
                case SDPVariable.ServiceState:
                case SDPVariable.DeliveredQueueTimeTotal:
                case SDPVariable.DeliveredQueueTimeMax:
                case SDPVariable.DeliveredQueueTimeAvg:
                case SDPVariable.DeliveredQueueTimeCount:
                case SDPVariable.HistoricalQueueTimeTotal:
                case SDPVariable.HistoricalQueueTimeMax:
                case SDPVariable.HistoricalQueueTimeAvg:
                case SDPVariable.HistoricalQueueTimeCount:
                case SDPVariable.EnqueuedTimeMax:
                    return true;

                default:
                    // Everything else goes to CommonStatisticalDataProvider's check. A false from
                    // there makes SetSDPVariable return false without touching
                    // DataProviderVariables, and makes SetSDPVariableList return false while it
                    // still applies the list's other entries.
                    return base.CheckVariable(variable);

            }
        }
    }
}
