/*
 * Builds the throttling data layer objects from a connection string and an optional trace
 * callback. Each call returns a new object; nothing is cached or shared.
 */
using System.Collections.Concurrent;
using Dortarix.Tools.Trace;


namespace Dortarix.QuareVex.General.Throttling.Data
{
    public static class ThrottlingDataLayerFactory
    {
        public static IThrottlingDataLayer Create(string connectionString)
        {
            // A null trace delegate makes every WriteAll in the created layer a no-op.
            return Create(connectionString, null);
        }

        public static IThrottlingDataLayer Create(string connectionString, TraceClientBase.WriteAllDelegate writeAllDelegate)
        {
            return new ThrottlingDataLayer(connectionString, writeAllDelegate);
        }

        public static IThrottlingConfigurationDataLayer CreateConfiguration(string connectionString, IThrottlingPolicy policy, TraceClientBase.WriteAllDelegate writeAllDelegate)
        {
            return new ThrottlingConfigurationDataLayer(connectionString, policy, writeAllDelegate);
        }

        public static IThrottlingInstancePoliciesDataLayer CreateInstancePolicies(string connectionString, TraceClientBase.WriteAllDelegate writeAllDelegate)
        {
            return new ThrottlingInstancePoliciesDataLayer(connectionString, writeAllDelegate);
        }

        public static IThrottlingUserPoliciesDataLayer CreateUserPolicies(string connectionString, string instance, TraceClientBase.WriteAllDelegate writeAllDelegate)
        {
            // The user-policy layer is bound to one instance name, which it passes with every
            // call.
            return new ThrottlingUserPoliciesDataLayer(connectionString, instance, writeAllDelegate);
        }
    }
}
