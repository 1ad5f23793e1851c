/*
 * Lists the variables a team-level statistics query may request beyond the common provider's set.
 * The list matches the site provider's nineteen variables (agent counts, abandoned interactions,
 * and login and preview times) plus BusinessOutcomesCount, for twenty in all. CheckVariable
 * accepts exactly those twenty before deferring to CommonStatisticalDataProvider. Both lists must
 * change together so that SetSDPVariableAll and SetSDPVariable agree on what a team query can
 * hold.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Team statistics.
    /// </summary>
    [Serializable()]
    public class TeamStatisticalDataProvider: CommonStatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public TeamStatisticalDataProvider(): base (SDPDataTableType.TeamSDPDT)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // The dictionary returned by the common provider is extended and returned, giving that
            // base set plus these twenty.
            var validVariables = base.GetValidVariables();

            // Add throws ArgumentException if the base already supplied one of these keys, so a
            // variable moved into the common list must be removed here.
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
            validVariables.Add(SDPVariable.InteractionsAbandonedTotal, true);
            validVariables.Add(SDPVariable.LoginTimeTotal, true);
            validVariables.Add(SDPVariable.LoginTimeMax, true);
            validVariables.Add(SDPVariable.LoginTimeAvg, true);
            validVariables.Add(SDPVariable.LoginTimeCount, true);
            validVariables.Add(SDPVariable.PreviewTimeTotal, true);
            validVariables.Add(SDPVariable.PreviewTimeMax, true);
            validVariables.Add(SDPVariable.PreviewTimeAvg, true);
            validVariables.Add(SDPVariable.PreviewTimeCount, true);
            // BusinessOutcomesCount is the one variable this team list has beyond the site
            // provider's; the service provider lists it as well.
            validVariables.Add(SDPVariable.BusinessOutcomesCount, true);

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

                case SDPVariable.LoginTimeTotal:
                case SDPVariable.LoginTimeMax:
                case SDPVariable.LoginTimeAvg:
                case SDPVariable.LoginTimeCount:
                case SDPVariable.InteractionsAbandonedTotal:

                // BusinessOutcomesCount is kept in this switch too; without it, SetSDPVariable
                // would refuse it for a team unless the common check accepted it, even though
                // SetSDPVariableAll(true) includes it.
                case SDPVariable.BusinessOutcomesCount:

                case SDPVariable.PreviewTimeTotal:
                case SDPVariable.PreviewTimeMax:
                case SDPVariable.PreviewTimeAvg:
                case SDPVariable.PreviewTimeCount:
                    return true;

                default:
                    // Other variables go to the common provider's check; for example, QueueLength,
                    // which the service provider accepts, reaches that check from here.
                    return base.CheckVariable(variable);
            }
        }
    }
}
