using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Skill statistics.
    /// </summary>
    [Serializable()]
    public class SkillStatisticalDataProvider: StatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public SkillStatisticalDataProvider(): base (SDPDataTableType.SkillSDPDT)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // Built from scratch rather than from a base set, so skills expose only these agent
            // counts and Name.
            return new Dictionary<SDPVariable, bool>{
                    {SDPVariable.AgentsAvailableCount, true},
                    {SDPVariable.AgentsLoggedCount, true},
                    {SDPVariable.AgentsNotReadyCount, true},
                    {SDPVariable.AgentsReadyCount, true},
                    {SDPVariable.AgentsIdleCount, true},
                    {SDPVariable.AgentsBusyCount, true},
                    {SDPVariable.AgentsPreviewingCount, true},
                    {SDPVariable.AgentsReservedCount, true},
                    {SDPVariable.AgentsWrapupCount, true},
                    {SDPVariable.AgentsSignedInCount, true},
                    {SDPVariable.Name, true},
            };
        }

        /// <summary>
        /// Checks, if the varable if valid for this type of data provider
        /// </summary>
        /// <param name="variable">variable to check</param>
        /// <returns>true if it is valid</returns>
        protected override bool CheckVariable(SDPVariable variable)
        {
            // Must match the keys returned by GetValidVariables.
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
                case SDPVariable.Name:
                    return true;
                default:
                    // No fallback to the base class; anything not listed is rejected.
                    return false;
            }
        }
    }
}
