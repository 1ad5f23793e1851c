/*
 * Parses and builds connection strings made of semicolon-separated "name=value" pairs, handling
 * only the Data Source and Initial Catalog properties. GetConnectionData reads both values,
 * GetConnectionString writes them back in a fixed order, and StripDBName keeps only the Data
 * Source segment. Any other properties are dropped along the way.
 */
using System;
using System.Globalization;
using System.Linq;

namespace Dortarix.Tools
{
    public static class AnalysisServicesHelper
    {
        #region Public methods

        /// <summary>
        /// Returns the data base name and database instance that will be used for the connection
        /// </summary>
        public static void GetConnectionData(string analysisConnection, out string host, out string dbName)
        {
            // Both outputs start empty, so a null or empty input, or one lacking either property,
            // yields empty strings rather than nulls.
            host = string.Empty;
            dbName = string.Empty;

            if (string.IsNullOrEmpty(analysisConnection))
            {
                return;
            }

            var analysisConnectionSplit = analysisConnection.Split(';');
            foreach (var analysisProperty in analysisConnectionSplit)
            {
                var propTrim = analysisProperty.Trim();
                // Matching is a case-insensitive prefix test on the trimmed segment, and a
                // property that appears twice keeps its later value. The value is the text between
                // the first and second '=', so "Data Source = srv1 ; Initial Catalog=Sales" gives
                // host "srv1" and dbName "Sales".
                if (propTrim.StartsWith("Data Source", StringComparison.OrdinalIgnoreCase))
                {
                    var splitHost = propTrim.Split('=');
                    if (splitHost.Length > 1)
                    {
                        host = splitHost[1].Trim();
                    }
                }
                else if (propTrim.StartsWith("Initial Catalog", StringComparison.OrdinalIgnoreCase))
                {
                    var splitDB = propTrim.Split('=');
                    if (splitDB.Length > 1)
                    {
                        dbName = splitDB[1].Trim();
                    }

                }
            }
        }

        /// <summary>
        /// Returns the connection string that comes from the host and database name
        /// </summary>
        public static string GetConnectionString(string host, string dbName)
        {
            return GetConnectionString(host, dbName, true);
        }

        /// <summary>
        /// Returns the connection string that comes from the host and database name
        /// </summary>
        public static string GetConnectionString(string host, string dbName, bool withDbName)
        {
            // Nulls become empty strings so the Trim calls below cannot throw. With withDbName
            // false the catalog is ignored, giving for example "Data Source=srv1".
            if (host == null)
            {
                host = string.Empty;
            }

            if (dbName == null)
            {
                dbName = string.Empty;
            }

            if (!withDbName)
            {
                return string.Format(CultureInfo.InvariantCulture, "Data Source={0}", host.Trim());
            }

            return string.Format(CultureInfo.InvariantCulture, "Data Source={0};Initial Catalog={1}", host.Trim(), dbName.Trim());
        }

        /// <summary>
        /// Strips the initial catalog, leaving only the datasource
        /// </summary>
        public static string StripDBName(string connectionString)
        {
            if (string.IsNullOrWhiteSpace(connectionString))
                return connectionString;

            string[] connectionStringProperties = connectionString.Split(';');

            foreach (var analysisProperty in connectionStringProperties)
            {
                string propTrim = analysisProperty.Trim();
                // Returns the first matching segment trimmed, with its name and value intact. A
                // string with no Data Source segment yields an empty string, while a null or
                // whitespace input is returned unchanged.
                if (propTrim.StartsWith("Data Source", StringComparison.InvariantCultureIgnoreCase))
                {
                    return propTrim;
                }
            }

            return string.Empty;
        }
        #endregion
    }
}
