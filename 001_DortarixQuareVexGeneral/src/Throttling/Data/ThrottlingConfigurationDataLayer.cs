/*
 * Reads and writes the throttling configurations of one policy through stored procedures, keyed by
 * that policy's Id. Load fills the policy's configuration map in place and returns the same policy
 * object. Create and Update send one request type's limits and run inside the base class's
 * RetryOperationOnError. A time window of TimeSpan.MinValue goes to and comes back from the
 * database as TimeWindowNull.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class ThrottlingConfigurationDataLayer : ThrottlingDataLayerBase, IThrottlingConfigurationDataLayer
    {
        private const string spLoad = "[dbo].[spThrottlingPolicyConfigurationLoad]";
        private const string spCreate = "[dbo].[spThrottlingPolicyConfigurationCreate]";
        private const string spUpdate = "[dbo].[spThrottlingPolicyConfigurationUpdate]";

        /// <summary>
        /// Stored in place of a TimeSpan.MinValue window, and Load turns it back, so a
        /// configuration with no window survives a round trip; a 90-second window is stored as 90.
        /// </summary>
        public const int TimeWindowNull = -1;

        private IThrottlingPolicy policy;

        public ThrottlingConfigurationDataLayer(string connectionString, IThrottlingPolicy policy, Tools.Trace.TraceClientBase.WriteAllDelegate writeAllDelegate)
            : base(connectionString, writeAllDelegate)
        {
            // Every procedure call uses this policy's Id, so a policy is required.
            if (policy == null) { throw new ArgumentNullException(nameof(policy)); }

            this.policy = policy;
        }

        #region Public Properties

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        internal static SqlCommand DataSubscriptionCommand
        {
            get
            {
                return new SqlCommand
                {
                    CommandType = CommandType.StoredProcedure,
                    CommandText = spLoad,
                    Parameters =
                    {
                        new SqlParameter("@PolicyId", -1)
                    },
                    Notification = null
                };
            }
        }

        #endregion Public Properties

        #region IThrottlingConfigurationDataLayer Members

        public void Create(RequestType requestType, IThrottlingConfiguration configuration)
        {
            if (configuration == null) { throw new ArgumentNullException(nameof(configuration)); }

            RetryOperationOnError(() =>
            {
                return Microsoft.ApplicationBlocks.Data.SqlHelper.ExecuteNonQuery(ConnectionString, spCreate, policy.Id, requestType, configuration.MaxConcurrentRequests, configuration.MaxRequestsPerTimeWindow, configuration.TimeWindow == TimeSpan.MinValue ? TimeWindowNull : configuration.TimeWindow.TotalSeconds);
            });
        }

        public IThrottlingPolicy Load()
        {
            // Unlike Create and Update, the read runs once and not through RetryOperationOnError.
            using (var reader = Microsoft.ApplicationBlocks.Data.SqlHelper.ExecuteReader(ConnectionString, spLoad, policy.Id))
            {
                while (reader.Read())
                {
                    // Column 0 holds the request type as a 16-bit integer; columns 1 to 3 hold the
                    // two counts and the window in seconds.
                    RequestType requestType = (RequestType)reader.GetInt16(0);

                    ThrottlingConfiguration trottlingConfiguration = new ThrottlingConfiguration
                    {
                        MaxConcurrentRequests = reader.GetInt32(1),
                        MaxRequestsPerTimeWindow = reader.GetInt32(2),
                        TimeWindow = (reader.GetInt32(3) == TimeWindowNull ? TimeSpan.MinValue : TimeSpan.FromSeconds(reader.GetInt32(3)))
                    };
                    WriteAll(Tools.Trace.Level.Info, "   :: Config: ", trottlingConfiguration.ToString());
                    // Each row adds or replaces the entry for its request type; entries the
                    // procedure does not return stay in the map from earlier loads.
                    policy.ConfigurationList.AddOrUpdate(requestType, trottlingConfiguration,
                    (key, oldValue) => trottlingConfiguration);
                }
            }

            return policy;
        }

        public bool Update(RequestType requestType, IThrottlingConfiguration configuration)
        {
            if (configuration == null) { throw new ArgumentNullException(nameof(configuration)); }

            return RetryOperationOnError(() =>
            {
                // True when ExecuteNonQuery returns a nonzero count, such as one updated row.
                return Microsoft.ApplicationBlocks.Data.SqlHelper.ExecuteNonQuery(ConnectionString, spUpdate, policy.Id, requestType, configuration.MaxConcurrentRequests, configuration.MaxRequestsPerTimeWindow, configuration.TimeWindow == TimeSpan.MinValue ? TimeWindowNull : configuration.TimeWindow.TotalSeconds) != 0;
            });
        }

        #endregion IThrottlingConfigurationDataLayer Members
    }
}
