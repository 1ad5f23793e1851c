/*
 * Non-redundant location-storage reconfigurator entity, identified by a component name with a
 * fixed suffix.
 */
using System;

// SubscriberType
using Dortarix.QuareVex.General.Remoting;

using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Storage.Location
{
    [Serializable]
    public class LocationStorageReconfiguratorNonRedundantEntity : Entity, ILocationStorageReconfiguratorEntity
    {
        // properties
        public string ComponentName { get; protected set; }

        public LocationStorageReconfiguratorNonRedundantEntity(string componentName, TraceClientBase tracer)
            : base(SubscriberType.NonRedundantObjectRef, tracer)
        {
            ComponentName = componentName;
        }

        public override string GetName()
        {
            // "Stats" gives "StatsLocationStorageReconfigurator(NR)". A null name concatenates as
            // empty.
            return ComponentName + "LocationStorageReconfigurator(NR)";
        }
    }
}
