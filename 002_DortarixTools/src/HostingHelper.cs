using System;

namespace Dortarix.Tools
{
    /// <summary>
    /// Keeps the hosting context (the instance a piece of work belongs to) per thread.
    /// </summary>
    public static class HostingHelper
    {
        public const string SystemContext = "#system#";

        [ThreadStatic]
        private static string instanceContext;

        public static string GetInstanceFromContext()
        {
            return instanceContext;
        }

        public static void SetInstanceContext(string instance)
        {
            instanceContext = instance;
        }

        public static void SetSystemContext()
        {
            instanceContext = SystemContext;
        }

        /// <summary>
        /// The instance served under a hosting domain: the domain itself, empty when none is set.
        /// </summary>
        public static string GetInstance(string hostingDomain)
        {
            return hostingDomain ?? string.Empty;
        }
    }
}
