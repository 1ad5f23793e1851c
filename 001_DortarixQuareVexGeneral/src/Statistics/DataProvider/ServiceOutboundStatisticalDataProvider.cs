/*
 * Adds outbound dialling, preview and park-time variables on top of the service provider's set.
 * GetValidVariables grows the dictionary returned by ServiceStatisticalDataProvider, which itself
 * extends its own base, so the valid set is three layers deep. CheckVariable mirrors that with the
 * same fifteen outbound cases and falls back down the chain for everything else. The second
 * constructor keeps this variable set but binds another SDPDataTableType.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Service outbound statistics.
    /// </summary>
    [Serializable()]
    public class ServiceOutboundStatisticalDataProvider: ServiceStatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ServiceOutboundStatisticalDataProvider(): base (SDPDataTableType.ServiceOutboundSDPDT)
        {
        }

        /// <summary>
        /// Constructor with SDP type parameter.
        /// </summary>
        public ServiceOutboundStatisticalDataProvider(SDPDataTableType type): base (type)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            var validVariables = base.GetValidVariables();

            // Add is used rather than the indexer, so a variable already supplied by a base layer
            // throws ArgumentException instead of being silently overwritten; keep these fifteen
            // distinct from the service and common lists.
            validVariables.Add(SDPVariable.OutboundCallsPower, true);
            validVariables.Add(SDPVariable.OutboundCallsPredictive, true);
            validVariables.Add(SDPVariable.OutboundCallsRetention, true);
            validVariables.Add(SDPVariable.OutboundCallsRouting, true);
            validVariables.Add(SDPVariable.OutboundCallsParked, true);
            validVariables.Add(SDPVariable.SessionOutcomesCount, true);
            validVariables.Add(SDPVariable.PreviewTimeTotal, true);
            validVariables.Add(SDPVariable.PreviewTimeMax, true);
            validVariables.Add(SDPVariable.PreviewTimeAvg, true);
            validVariables.Add(SDPVariable.PreviewTimeCount, true);
            validVariables.Add(SDPVariable.NuisanceRatio, true);
            validVariables.Add(SDPVariable.ParkTimeTotal, true);
            validVariables.Add(SDPVariable.ParkTimeMax, true);
            validVariables.Add(SDPVariable.ParkTimeAvg, true);
            validVariables.Add(SDPVariable.ParkTimeCount, true);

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
                case SDPVariable.NuisanceRatio:
                case SDPVariable.SessionOutcomesCount:
                case SDPVariable.OutboundCallsPredictive:
                case SDPVariable.OutboundCallsPower:
                case SDPVariable.OutboundCallsRetention:
                case SDPVariable.OutboundCallsRouting:
                case SDPVariable.OutboundCallsParked:
                case SDPVariable.PreviewTimeTotal:
                case SDPVariable.PreviewTimeMax:
                case SDPVariable.PreviewTimeAvg:
                case SDPVariable.PreviewTimeCount:
                case SDPVariable.ParkTimeTotal:
                case SDPVariable.ParkTimeMax:
                case SDPVariable.ParkTimeAvg:
                case SDPVariable.ParkTimeCount:
                    return true;

                default:
                    // For example, NuisanceRatio is accepted here, while QueueLength falls through
                    // to ServiceStatisticalDataProvider, which accepts it. If no layer accepts a
                    // variable, SetSDPVariable returns false and leaves DataProviderVariables
                    // unchanged.
                    return base.CheckVariable(variable);
            }
        }
    }
}
