/*
 * Describes a standalone provider for predictive session statistics. It derives straight from
 * StatisticalDataProvider, so its variable set is closed and not layered on any shared base list.
 * GetValidVariables and CheckVariable list the same fifteen variables, from rates and averages to
 * per-outcome try counts, and must be kept in step.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Service session for predictive backup statistics.
    /// </summary>
    [Serializable()]
    public class ServicePredictiveSessionsStatisticalDataProvider: StatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ServicePredictiveSessionsStatisticalDataProvider(): base (SDPDataTableType.ServicePredictiveSessionsSDPDT)
        {
        }

        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public override Dictionary<SDPVariable, bool> GetValidVariables()
        {
            // A new dictionary is built on every call, so the one that SetSDPVariableAll installs
            // as DataProviderVariables is not shared with any other call, and later SetSDPVariable
            // removals change only that instance.
            return new Dictionary<SDPVariable, bool> {
                    { SDPVariable.SuccessRate, true },
                    { SDPVariable.EnqueueRate, true },
                    { SDPVariable.CallSetupAvg, true },
                    { SDPVariable.WrapupTimeAvg, true },
                    { SDPVariable.CallIVRAvg, true },
                    { SDPVariable.NuisanceRatio, true },
                    { SDPVariable.CallsEnqueued, true },
                    { SDPVariable.TriesBusy, true },
                    { SDPVariable.TriesConnected, true },
                    { SDPVariable.TriesInvalidNumber, true },
                    { SDPVariable.TriesNoAnswer, true },
                    { SDPVariable.TriesVoiceMail, true },
                    { SDPVariable.TriesFax, true },
                    { SDPVariable.TriesReject, true },
                    { SDPVariable.TriesNotReachable, true }
                };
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
                case SDPVariable.WrapupTimeAvg:
                case SDPVariable.NuisanceRatio:
                case SDPVariable.SuccessRate:
                case SDPVariable.EnqueueRate:
                case SDPVariable.CallSetupAvg:
                case SDPVariable.CallIVRAvg:
                case SDPVariable.CallsEnqueued:
                case SDPVariable.TriesBusy:
                case SDPVariable.TriesConnected:
                case SDPVariable.TriesInvalidNumber:
                case SDPVariable.TriesNoAnswer:
                case SDPVariable.TriesVoiceMail:
                case SDPVariable.TriesFax:
                case SDPVariable.TriesReject:
                case SDPVariable.TriesNotReachable:
                    return true;

                default:
                    // There is no base check to defer to, so anything outside the list is refused.
                    // For example, a list that includes QueueLength makes SetSDPVariableList
                    // return false, though it still applies the other entries of that list.
                    return false;
            }
        }
    }
}
