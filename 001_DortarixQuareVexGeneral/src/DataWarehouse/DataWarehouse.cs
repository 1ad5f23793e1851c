using System;
using System.Collections.Generic;
using Microsoft.ApplicationBlocks.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;
using Dortarix.Tools;
using Dortarix.Tools.AuthenticationUtilities;

namespace Dortarix.QuareVex.General.DataWarehouse
{
    #region DataWarehouse

    /// <summary>
    /// Encapsulates methods and properties associated with the DataWarehouse.
    /// Initially, this will be used to get a list of AnalysisServerI Instances
    /// that are associated with a given Data Source / DB server.
    /// </summary>
    public static class DataWarehouse
    {
        /// <summary>
        /// Validate connection to the Analysis Service
        /// </summary>
        /// <param name="analysisService">Analysis Service object to use in check.</param>
        /// <returns>True - Passed Validation / False - Failed Validation</returns>
        public static bool IsValidAnalysis(AnalysisService analysisService)
        {
            ImpersonationContext impersonationContext = new ImpersonationContext();
            try
            {
                // The password is stored encrypted and is decrypted only for this sign-in attempt.
                if (impersonationContext.ImpersonateValidUser(
                    analysisService.ASUsername,
                    analysisService.ASDomain,
                    AESHelper.DecryptString(analysisService.ASPassword)))
                {
                    // The impersonation is ended as soon as sign-in succeeds, so the calling
                    // thread goes on under its own identity and the check has no lasting effect.
                    impersonationContext.UndoImpersonation();
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception)
            {
                // Any exception, including one from decrypting the stored password, counts as a
                // failed validation rather than reaching the caller.
                return false;
            }
        }

        /// <summary>
        /// Get the KeyValuePair from the Dictionary based on the Data Source name and Initial Catalog.
        /// </summary>
        /// <param name="analysisServices">List of Analysis Services to search</param>
        /// <param name="asDataSource">Data Source associated with the Analysis Service</param>
        /// <param name="asInitialCatalog">Initial Catalog associated with the Analysis Service</param>
        public static AnalysisService GetAssociatedAS(Dictionary<int, AnalysisService> analysisServices, string asDataSource, string asInitialCatalog)
        {
            // A null dictionary gives null, the same result as finding no match.
            if (analysisServices == null)
            {
                return null;
            }
            AnalysisService analysisService = null;
            foreach (KeyValuePair<int, AnalysisService> entry in analysisServices)
            {
                // The match is exact and case-sensitive, because string equality is ordinal. The
                // first match in dictionary enumeration order is returned and later duplicates are
                // ignored.
                if (entry.Value.ASDataSource == asDataSource && entry.Value.ASInitialCatalog == asInitialCatalog)
                {
                    analysisService = entry.Value;
                    break;
                }
            }

            return analysisService;
        }

        /// <summary>
        /// Get the DataWarehouse from the Dictionary based on the Data Source Name and Initial Catalog.
        /// </summary>
        /// <param name="analysisServices">The Dictionary to pull from.</param>
        /// <param name="dwDataSource">The Data Source Name that's part of the connection string.</param>
        /// <param name="dwInitialCatalog">The Initial Catalog that's part of the connection string.</param>
        public static AnalysisService GetAssociatedDW(Dictionary<int, AnalysisService> analysisServices, string dwDataSource, string dwInitialCatalog)
        {
            if (analysisServices == null)
            {
                return null;
            }
            AnalysisService analysisService = null;
            foreach (KeyValuePair<int, AnalysisService> entry in analysisServices)
            {
                // This compares the data warehouse fields rather than the analysis-server ones,
                // with the same exact, first-match rule.
                if (entry.Value.DWDataSource == dwDataSource && entry.Value.DWInitialCatalog == dwInitialCatalog)
                {
                    analysisService = entry.Value;
                    break;
                }
            }

            return analysisService;
        }

        /// <summary>
        /// Get the AnalysisService object associated with the provided DW dictionary & Instance Name
        /// </summary>
        /// <param name="analysisService">DW dictionary</param>
        /// <param name="instanceName">The Name of the Instance we want to filter by.</param>
        public static AnalysisService GetAssociatedDW(Dictionary<int, AnalysisService> analysisService, string instanceName)
        {
            // Is Dictionary Empty?
            if (analysisService == null)
            {
                // Callers get an empty AnalysisService rather than null here, unlike the two
                // overloads above, so they can read its members without a null check.
                return new AnalysisService();
            }

            // Filter the dictionary.
            foreach (KeyValuePair<int, AnalysisService> entry in analysisService)
            {
                // The first pass takes an entry whose instance matches as the default one, so it
                // wins over any entry that only contains the name.
                if (entry.Value.ContainsInstanceIsDefault(instanceName))
                {
                    return entry.Value;
                }
            }

            // If the above code couldn't find an instance that is equal to the instanceName search for the first 
            // instance that contains the instance name.
            foreach (KeyValuePair<int, AnalysisService> entry in analysisService)
            {
                // The second pass is reached only when no entry matched as default, and it takes
                // the first entry that holds the instance name at all.
                if (entry.Value.ContainsInstance(instanceName))
                {
                    return entry.Value;
                }
            }

            // No match falls back to an empty AnalysisService as well, so a caller cannot tell a
            // missing dictionary from an instance name that matched nothing.
            return new AnalysisService();
        }
     
    }    

    #endregion
}
