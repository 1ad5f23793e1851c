/*
 * Lists the variables a site-level statistics query may request on top of the common provider's
 * set: agent counts by state, abandoned interactions, and the total, maximum, average and count of
 * login time and of preview time. GetValidVariables and CheckVariable carry the same nineteen
 * variables, so any variable installed by SetSDPVariableAll is also one that SetSDPVariable would
 * accept.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Site statistics.
    /// </summary>
    [Serializable()]
    public class SiteStatisticalDataProvider: CommonStatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public SiteStatisticalDataProvider(): base (SDPDataTableType.SiteSDPDT)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // The dictionary from the common provider is extended and returned, giving that base
            // set plus the nineteen site variables.
            var validVariables = base.GetValidVariables();

            // Add throws ArgumentException for a key already in the base dictionary, so these
            // nineteen must stay out of the common provider's list.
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
            // Login time comes in four forms here: total, max, average and count. The service
            // provider lists SignInTime in the same four forms, and those are separate variables
            // from these.
            validVariables.Add(SDPVariable.LoginTimeTotal, true);
            validVariables.Add(SDPVariable.LoginTimeMax, true);
            validVariables.Add(SDPVariable.LoginTimeAvg, true);
            validVariables.Add(SDPVariable.LoginTimeCount, true);
            validVariables.Add(SDPVariable.PreviewTimeTotal, true);
            validVariables.Add(SDPVariable.PreviewTimeMax, true);
            validVariables.Add(SDPVariable.PreviewTimeAvg, true);
            validVariables.Add(SDPVariable.PreviewTimeCount, true);

            // The result replaces DataProviderVariables as a whole when SetSDPVariableAll(true) is
            // called.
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
                // The cases hold the same set as GetValidVariables in a different order; for
                // example, LoginTimeAvg returns true here directly.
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
                case SDPVariable.PreviewTimeTotal:
                case SDPVariable.PreviewTimeMax:
                case SDPVariable.PreviewTimeAvg:
                case SDPVariable.PreviewTimeCount:
                    return true;

                default:
                    // Variables outside the site list go to the common provider's check, which
                    // decides whether SetSDPVariable adds the variable or returns false.
                    return base.CheckVariable(variable);
            }
        }
    }
}
