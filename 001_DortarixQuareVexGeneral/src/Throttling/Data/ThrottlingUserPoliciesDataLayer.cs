/*
 * Reads and writes throttling policy ids per user id for the single instance given at
 * construction, which is sent as the first argument of every stored procedure. A policy id of -1
 * turns Create and Update into Delete, and CreateOrUpdate tries Update before Create. Writes retry
 * through RetryOperationOnError; Load does not.
 */
using System;
using System.Collections.Concurrent;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics.CodeAnalysis;
using Dortarix.Tools.Trace;
using Microsoft.ApplicationBlocks.Data;


namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class ThrottlingUserPoliciesDataLayer : ThrottlingDataLayerBase, IThrottlingUserPoliciesDataLayer
    {
        private const string spLoad = "[dbo].[spThrottlingPolicyByUser]";

        private const string spCreate = "[dbo].[spThrottlingPolicyUserCreate]";

        private const string spUpdate = "[dbo].[spThrottlingPolicyUserUpdate]";

        private const string spDelete = "[dbo].[spThrottlingPolicyUserDelete]";

        #region Variables
        private string instance;
        #endregion

        #region Initialization

        public ThrottlingUserPoliciesDataLayer(string connectionString, string instance, TraceClientBase.WriteAllDelegate writeAllDelegate)
            : base(connectionString, writeAllDelegate)
        {
            this.instance = instance;
        }

        #endregion
        #region Properties

        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        internal static SqlCommand DataSubscriptionCommand => new SqlCommand
        {
            CommandType = CommandType.StoredProcedure,
            CommandText = spLoad,
            Parameters = { new SqlParameter("@Instance", SqlDbType.NVarChar, 32) { Value = DBNull.Value } },
            Notification = null
        };

        #endregion
        #region Methods

        public void Create(int userId, int policyId)
        {
            // -1 removes the user's policy instead of storing it.
            if (policyId == -1)
            {
                Delete(userId);
                return;
            }

            // Arguments are positional: instance, then user id, then policy id.
            RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spCreate, this.instance, userId, policyId),
                $"Instance <{this.instance}>, User <{userId}> or Policy <{policyId}> already exist.",
                $"Instance <{this.instance}>, User <{userId}> or Policy <{policyId}> reference data doesn't exist");
        }

        public bool Delete(int userId)
        {
            // True when at least one row was removed for this user in this instance.
            return RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spDelete, this.instance, userId) != 0);
        }

        public ConcurrentDictionary<int, int> Load()
        {
            ConcurrentDictionary<int, int> info = new ConcurrentDictionary<int, int>();
            using (QuareVexSqlDataReader reader = SqlHelper.ExecuteReader(ConnectionString, spLoad, this.instance))
            {
                while (reader.Read())
                {
                    // Column 0 is the user id and column 1 the policy id; duplicate user ids keep
                    // the first value, with no trace.
                    info.TryAdd(reader.GetInt32(0), reader.GetInt32(1));
                }
            }

            return info;
        }

        public bool Update(int userId, int policyId)
        {
            if (policyId == -1)
            {
                return Delete(userId);
            }

            return RetryOperationOnError(() => SqlHelper.ExecuteNonQuery(ConnectionString, spUpdate, this.instance, userId, policyId) != 0);
        }

        public void CreateOrUpdate(int userId, int policyId)
        {
            // A false from Update, whether no row matched or retries ran out, leads to Create,
            // which may then throw InvalidOperationException for a duplicate.
            if (!Update(userId, policyId))
            {
                Create(userId, policyId);
            }
        }
        #endregion
    }
}
