/*
 * Holds a policy's identity, type and default flag plus its configurations for each request type.
 * The map is created empty in the constructor and cannot be swapped from outside, so loaders fill
 * it in place through ConcurrentDictionary's thread-safe add and update calls.
 */
using System.Collections.Concurrent;

namespace Dortarix.QuareVex.General.Throttling
{
    public class ThrottlingPolicy : IThrottlingPolicy
    {
        #region Properties

        public int Id { get; set; }

        public string Name { get; set; }

        public ConcurrentDictionary<RequestType, IThrottlingConfiguration> ConfigurationList { get; private set; }

        public ThrottlingPolicyType PolicyType { get; set; }

        public bool IsDefault { get; set; }

        #endregion Properties

        #region Constructors

        public ThrottlingPolicy()
        {
            ConfigurationList = new ConcurrentDictionary<RequestType, IThrottlingConfiguration>();
        }

        #endregion Constructors

        #region Overrided Methods

        /// <summary>
        /// Trace text only; the configurations are left out.
        /// </summary>
        public override string ToString()
        {
            return "Id:" + Id + " Name:" + Name + " PolicyType:" + PolicyType + " IsDefault:" + IsDefault;
        }

        #endregion Overrided Methods
    }
}
