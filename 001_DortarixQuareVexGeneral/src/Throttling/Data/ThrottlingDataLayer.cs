/*
 * Reads and writes throttling policies through stored procedures, and raises OnDataChanged when
 * policy, instance-policy or user-policy data changes in the database. Change detection uses
 * SqlDependency. Adding a handler starts the dependency listener once and registers notifications
 * by running each subscription command and draining its reader. Removing the last handler stops
 * the listener. A notification is one-shot, so each one starts a single pending timer, and after
 * DataChangeDelay milliseconds the timer registers all subscriptions again. Loading builds
 * policies row by row and fills each one's configuration through a separate configuration data
 * layer.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;
using Dortarix.Tools.Trace;
using Microsoft.ApplicationBlocks.Data;

namespace Dortarix.QuareVex.General.Throttling.Data
{
    public class ThrottlingDataLayer : ThrottlingDataLayerBase, IThrottlingDataLayer, IDisposable
    {
        /// <summary>
        /// Pairs one or more notification commands with the handler that receives their changes;
        /// every command in Commands shares that handler.
        /// </summary>
        private class DataSubscrition
        {
            public SqlCommand[] Commands { get; set; }
            public OnChangeEventHandler EventHandler { get; set; }
        }

        /// <summary>
        /// Wait in milliseconds (30 seconds) before notifications are registered again after one
        /// fires; a DataChangeDelay of zero or less means no timer is started.
        /// </summary>
        private const int DefaultDataChangeDelay = 30000;

        private const string spLoad = "[dbo].[spThrottlingPolicyLoad]";
        private const string spCreate = "[dbo].[spThrottlingPolicyCreate]";
        private const string spUpdate = "[dbo].[spThrottlingPolicyUpdate]";
        private const string spDelete = "[dbo].[spThrottlingPolicyDelete]";

        private Timer dataChangedTimer;
        private bool disposedValue;
        /// <summary>
        /// Holds 1 after SqlDependency.Start has run for ConnectionString and 0 after Stop; it is
        /// changed only through Interlocked so Start and Stop each run once per cycle.
        /// </summary>
        private int dependencyStarted;

        private EventHandler<DataChangeEventArgs> onDataChanged;

        public int DataChangeDelay { get; set; }

        public IThrottlingInstancePoliciesDataLayer InstancePolicies { get; private set; }

        public ThrottlingDataLayer(string connectionString, TraceClientBase.WriteAllDelegate writeAllDelegate)
            : base(connectionString, writeAllDelegate)
        {
            // The instance-policies layer shares this object's connection string and trace
            // delegate.
            InstancePolicies = ThrottlingDataLayerFactory.CreateInstancePolicies(connectionString, writeAllDelegate);
            DataChangeDelay = DefaultDataChangeDelay;
        }

        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        private static SqlCommand DataSubscriptionCommand
        {
            get
            {
                return new SqlCommand
                {
                    CommandType = CommandType.StoredProcedure,
                    CommandText = spLoad,

                    Parameters = { new SqlParameter("@PolicyId", -1) },
                    Notification = null,
                };
            }
        }

        /// <summary>
        /// With disposing true the dependency listener is stopped; the timer is stopped and
        /// disposed on both paths, and disposedValue makes later calls do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    UnSubscribeChanges();
                }

                if (dataChangedTimer != null)
                {
                    // Setting due time and period to Infinite stops further callbacks from being
                    // scheduled before the timer is disposed.
                    dataChangedTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    dataChangedTimer.Dispose();
                }

                disposedValue = true;
            }
        }

        // override finalizer only if 'Dispose(bool disposing)' has code to free unmanaged resources
        ~ThrottlingDataLayer()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            // do not change this code. Put cleanup code in 'Dispose(bool disposing)' method
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public event EventHandler<DataChangeEventArgs> OnDataChanged
        {
            add
            {
                onDataChanged += value;
                // Every add registers a fresh set of dependencies, but SqlDependency.Start itself
                // runs only for the first.
                SubscribeChanges();
            }

            remove
            {
                onDataChanged -= value;
                // The listener is stopped only when the last handler is gone.
                if (onDataChanged == null)
                {
                    UnSubscribeChanges();
                }
            }
        }

        private void SubscribeChanges()
        {
            IEnumerable<DataSubscrition> subscriptionList = null;
            try
            {
                // Three subscriptions: the policy and configuration commands share the policy
                // handler, while instance policies and user policies each get their own handler.
                subscriptionList = new DataSubscrition[]
                {
                    new DataSubscrition
                    {
                        Commands = new SqlCommand[]{ DataSubscriptionCommand, ThrottlingConfigurationDataLayer.DataSubscriptionCommand },
                        EventHandler = SqlDependency_Policy_OnChange
                    }, 

                    new DataSubscrition
                    {
                        Commands = new SqlCommand[]{ ThrottlingInstancePoliciesDataLayer.DataSubscriptionCommand },
                        EventHandler = SqlDependency_InstancePolicies_OnChange
                    },

                    new DataSubscrition
                    {
                        Commands = new SqlCommand[]{ ThrottlingUserPoliciesDataLayer.DataSubscriptionCommand },
                        EventHandler = SqlDependency_UserPolicies_OnChange
                    },
                };

                // CompareExchange from 0 to 1 lets only one caller start the listener, even when
                // calls overlap.
                if (Interlocked.CompareExchange(ref dependencyStarted, 1, 0) == 0)
                {
                    SqlDependency.Start(ConnectionString);
                }
            }
            finally
            {
                // Registration runs in finally, so the commands are executed even if Start threw;
                // that exception then propagates. Each command is disposed after it has been
                // executed.
                if (subscriptionList != null)
                {
                    foreach (var sub in subscriptionList)
                    {
                        foreach (var cmd in sub.Commands)
                        {
                            SubscribeChanges(cmd, sub.EventHandler);
                            cmd.Dispose();
                        }
                    }
                }
            }
        }

        private void SubscribeChanges(SqlCommand sqlCommand, OnChangeEventHandler eventHandler)
        {
            // The dependency must exist before the command executes, because executing the command
            // is what registers the notification.
            var dependency = new SqlDependency(sqlCommand);
            dependency.OnChange += eventHandler;

            using (var conn = new SqlConnection(ConnectionString))
            {
                conn.Open();
                sqlCommand.Connection = conn;

                // The rows are not used; the reader is read to the end so the query completes and
                // its notification is registered.
                using (var r = sqlCommand.ExecuteReader())
                {
                    while (r.Read()) ;
                }
            }
        }

        private void UnSubscribeChanges()
        {
            // Exchange returns the previous value, so Stop runs only if a Start is still
            // outstanding, once per Start.
            if (Interlocked.Exchange(ref dependencyStarted, 0) == 1)
            {
                SqlDependency.Stop(ConnectionString);
            }
        }

        /// <summary>
        /// Each of the three handlers only tags the notification with its data source.
        /// </summary>
        private void SqlDependency_Policy_OnChange(object sender, SqlNotificationEventArgs e)
        {
            SqlDependency_OnChange(e, DataSources.Policy);
        }

        private void SqlDependency_InstancePolicies_OnChange(object sender, SqlNotificationEventArgs e)
        {
            SqlDependency_OnChange(e, DataSources.InstancePolicies);
        }

        private void SqlDependency_UserPolicies_OnChange(object sender, SqlNotificationEventArgs e)
        {
            SqlDependency_OnChange(e, DataSources.UserPolicies);
        }

        private void SqlDependency_OnChange(SqlNotificationEventArgs e, DataSources source)
        {
            try
            {
                WriteAll(Level.Verbose, ">> ThrottlingDataLayer::SqlDependency_OnChange Source:", source.ToString(),
                    " Type:", e.Type.ToString());

                // Only Change notifications reach subscribers; other types, such as subscription
                // results, are only traced.
                if ((e.Type == SqlNotificationType.Change) && (onDataChanged != null))
                {
                    onDataChanged(this, new DataChangeEventArgs(source));
                }

                // The timer is set for any notification type, and only one can be pending.
                // Example: with the default delay, one timer fires after 30000 ms and never
                // repeats, because its period is Infinite.
                if (dataChangedTimer == null && DataChangeDelay > 0)
                {
                    WriteAll(Level.Verbose, ">> ThrottlingDataLayer::OnDataChanged SetTimer:", DataChangeDelay);
                    dataChangedTimer = new Timer(DataChangedTimerCallback, null, DataChangeDelay, Timeout.Infinite);
                }
            }
            catch (Exception ex)
            {
                WriteAll(Level.Exception, "<< ThrottlingDataLayer::SqlDependency_OnChange Ex:", ex.ToString());
                // The exception is traced and then rethrown to the notification caller.
                throw;
            }
        }

        private void DataChangedTimerCallback(object state)
        {
            try
            {
                // Clearing the field first lets the next notification start a new timer; then all
                // three subscriptions are registered again.
                var timer = Interlocked.Exchange(ref dataChangedTimer, null);
                if (timer != null)
                {
                    timer.Change(Timeout.Infinite, Timeout.Infinite);
                    timer.Dispose();
                }

                SubscribeChanges();
            }
            catch (Exception ex)
            {
                // Exceptions are traced and not rethrown, because an unhandled exception on a
                // timer thread would end the process.
                WriteAll(Level.Exception, "<< ThrottlingDataLayer::DataChangedTimerCallback Ex:", ex.ToString());
            }
        }

        private IThrottlingConfigurationDataLayer CreateConfigurationDataLayer(IThrottlingPolicy policy)
        {
            // Each policy gets its own configuration layer, bound to that policy.
            return ThrottlingDataLayerFactory.CreateConfiguration(ConnectionString, policy, WriteAll);
        }

        public IList<IThrottlingPolicy> EagerLoad()
        {
            // -1 asks the load procedure for all policies.
            return InternalLoad(-1);
        }

        public IThrottlingPolicy LoadPolicy(int policyId)
        {
            var list = InternalLoad(policyId);
            // Zero rows and more than one row both return null.
            if (list.Count == 1)
            {
                return list[0];
            }
            else
            {
                return null;
            }
        }

        private IList<IThrottlingPolicy> InternalLoad(int policyID)
        {
            var returnResults = new List<IThrottlingPolicy>();

            // SqlHelper assigns the argument to the procedure's parameter by position. The columns
            // are read as 0 Id (int), 1 Name, 2 type (smallint cast to the enum) and 3 IsDefault.
            using (var dr = SqlHelper.ExecuteReader(ConnectionString, spLoad, policyID))
            {
                WriteAll(Level.Verbose, ">> PolicyLoad Id:", policyID);

                while (dr.Read())
                {
                    var policy = new ThrottlingPolicy
                    {
                        Id = dr.GetInt32(0),
                        Name = dr.GetString(1),
                        PolicyType = (ThrottlingPolicyType) dr.GetInt16(2),
                        IsDefault = dr.GetBoolean(3),
                    };
                    WriteAll(Level.Verbose, ":: ", policy.ToString());

                    // Load policy configuration items list
                    CreateConfigurationDataLayer(policy).Load();

                    // Each row costs a further configuration query before the policy is added.
                    returnResults.Add(policy);
                }
            }
            return returnResults;
        }

        public int CreatePolicy(IThrottlingPolicy policy)
        {
            if (policy == null)
            {
                throw new ArgumentNullException("policy");
            }

            // The create procedure returns the new id as a scalar. It is stored on the policy
            // before the configuration rows are created, so the configuration layer uses the new
            // id.
            var policyID = Convert.ToInt32(SqlHelper.ExecuteScalar(ConnectionString, spCreate,
                    policy.Name, policy.PolicyType, policy.IsDefault), CultureInfo.InvariantCulture);
            policy.Id = policyID;

            var configLayer = CreateConfigurationDataLayer(policy);
            foreach (var kv in policy.ConfigurationList)
            {
                configLayer.Create(kv.Key, kv.Value);
            }

            return policyID;
        }

        public bool UpdatePolicy(IThrottlingPolicy policy)
        {
            if (policy == null)
            {
                throw new ArgumentNullException("policy");
            }

            bool result = false;
            // The row update runs through the base class's RetryOperationOnError, and result
            // records whether a nonzero number of rows changed.
            RetryOperationOnError(
                delegate
                {
                    return (result = SqlHelper.ExecuteNonQuery(ConnectionString, spUpdate,
                        policy.Id, policy.Name, policy.PolicyType, policy.IsDefault)
                        != 0);
                });

            var configLayer = CreateConfigurationDataLayer(policy);
            foreach (var kv in policy.ConfigurationList)
            {
                // The non-short-circuit | runs Update for every item. Example: the row update is
                // false and two items return false and true, so the result is true.
                result = result | configLayer.Update(kv.Key, kv.Value);
            }

            return result;
        }

        public bool DeletePolicy(IThrottlingPolicy policy)
        {
            if (policy == null)
            {
                throw new ArgumentNullException("policy");
            }

            // True when the delete procedure reports a nonzero count of affected rows.
            return RetryOperationOnError(
                delegate
                {
                    return
                        (SqlHelper.ExecuteNonQuery(ConnectionString, spDelete,
                                policy.Id) != 0);
                });
        }


        public IThrottlingUserPoliciesDataLayer GetUserPolicies(string instance)
        {
            // A new user-policies layer scoped to the given instance is built on each call.
            return ThrottlingDataLayerFactory.CreateUserPolicies(ConnectionString, instance, WriteAll);
        }
    }
}
