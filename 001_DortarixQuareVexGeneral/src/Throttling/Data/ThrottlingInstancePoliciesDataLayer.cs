/*
 * Reads and writes the mapping from instance name to throttling policy id through four stored
 * procedures. A policy id of -1 means remove the mapping, so Create and Update both turn into
 * Delete. Writes go through RetryOperationOnError, while Load reads the whole mapping in one
 * unretried call.
 */
using System.Collections.Concurrent;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics.CodeAnalysis;
using Dortarix.Tools.Trace;
using Microsoft.ApplicationBlocks.Data;


namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class ThrottlingInstancePoliciesDataLayer : ThrottlingDataLayerBase, IThrottlingInstancePoliciesDataLayer
    {
        private const string spLoad = "[dbo].[spThrottlingPolicyByInstance]";

        private const string spCreate = "[dbo].[spThrottlingPolicyInstanceCreate]";

        private const string spUpdate = "[dbo].[spThrottlingPolicyInstanceUpdate]";

        private const string spDelete = "[dbo].[spThrottlingPolicyInstanceDelete]";

        #region Initialization

        public ThrottlingInstancePoliciesDataLayer(string connectionString, TraceClientBase.WriteAllDelegate writeAllDelegate)
            : base(connectionString, writeAllDelegate)
        {
        }

        #endregion
        #region Properties

        /// <summary>
        /// Every read of this property builds a new command, so the caller owns it and must dispose
        /// it.
        /// </summary>
        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        internal static SqlCommand DataSubscriptionCommand => new SqlCommand
        {
            CommandType = CommandType.StoredProcedure,
            CommandText = spLoad,
            Notification = null
        };

        #endregion
        #region Methods

        public void Create(string instance, int policyId)
        {
            // -1 means no policy: the mapping is deleted rather than stored.
            if (policyId == -1)
            {
                Delete(instance);
                return;
            }

            // SqlHelper passes values to the procedure's parameters by position, so instance and
            // policyId must follow the procedure's parameter order.
            RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spCreate, instance, policyId),
                $"Instance <{instance}> or Policy <{policyId}> already exist.",
                $"Instance <{instance}> or Policy <{policyId}> reference data doesn't exist");
        }

        public void CreateOrUpdate(string instance, int policyId)
        {
            // Update returns false when no row changed, and also when its retries run out. For
            // policyId -1, Update deletes; if nothing was there, Create runs and deletes again.
            if (!Update(instance, policyId))
            {
                Create(instance, policyId);
            }
        }

        public bool Delete(string instance)
        {
            // True when at least one row was removed.
            return RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spDelete, instance) != 0);
        }

        public ConcurrentDictionary<string, int> Load()
        {
            WriteAll(Level.DetailedTrace, $">> {nameof(Load)}InstancePolices");

            ConcurrentDictionary<string, int> info = new ConcurrentDictionary<string, int>();
            // A SqlException from the read is not retried and reaches the caller.
            using (QuareVexSqlDataReader reader = SqlHelper.ExecuteReader(ConnectionString, spLoad))
            {
                while (reader.Read())
                {
                    // Column 0 is the instance name and column 1 its policy id.
                    string instancePolily = reader.GetString(0);
                    int policyId = reader.GetInt32(1);

                    // On a duplicate instance name the first policy id is kept and the repeat is
                    // only logged.
                    if (info.TryAdd(instancePolily, policyId))
                    {
                        WriteAll(Level.DetailedTrace, $":: Instance:{instancePolily}, PolicyId:{policyId}");
                    }
                    else
                    {
                        WriteAll(Level.Info, $":: Instance:{instancePolily}, PolicyId:{policyId} - duplicated entry");
                    }
                }
            }
            WriteAll(Level.DetailedTrace, $"<< {nameof(Load)}InstancePolices");
            return info;
        }

        public bool Update(string instance, int policyId)
        {
            if (policyId == -1)
            {
                return Delete(instance);
            }

            return RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spUpdate, instance, policyId) != 0);
        }
        #endregion
    }
}
