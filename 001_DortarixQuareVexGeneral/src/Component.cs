namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Settings of the component running in this process.
    /// </summary>
    public static class Component
    {
        /// <summary>
        /// True when this process reaches the servers through NAT: the message proxies then show
        /// URLs on the message component's own addresses. Set by the hosting program.
        /// </summary>
        public static bool NATClient { get; set; }
    }
}
