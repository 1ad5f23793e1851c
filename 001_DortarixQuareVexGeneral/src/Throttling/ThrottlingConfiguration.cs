/*
 * Holds the throttling limits: a cap on concurrent requests and a cap on requests per time window.
 * Each non-empty constructor sets one kind of limit and marks the other unused, with -1 for counts
 * and TimeSpan.MinValue for the window. The parameterless constructor leaves the values at 0 and
 * TimeSpan.Zero.
 */
using System;

namespace Dortarix.QuareVex.General.Throttling
{
    public class ThrottlingConfiguration : IThrottlingConfiguration
    {
        public ThrottlingConfiguration() { }

        public ThrottlingConfiguration(int maxConcurrentRequests)
        {
            this.MaxConcurrentRequests = maxConcurrentRequests;
            this.MaxRequestsPerTimeWindow = -1;
            this.TimeWindow = TimeSpan.MinValue;
        }

        public ThrottlingConfiguration(int maxRequestsPerTimeWindow, TimeSpan timeWindow)
        {
            this.MaxConcurrentRequests = -1;
            this.MaxRequestsPerTimeWindow = maxRequestsPerTimeWindow;
            this.TimeWindow = timeWindow;
        }

        public int MaxConcurrentRequests
        {
            get;
            set;
        }

        public int MaxRequestsPerTimeWindow
        {
            get;
            set;

        }

        public TimeSpan TimeWindow
        {
            get;
            set;
        }

        /// <summary>
        /// The MinValue window is printed as -1 to match the count sentinels, so new
        /// ThrottlingConfiguration(5) gives "MaxConcurrentRequests:5 MaxRequestsTimeWindow:-1
        /// TimeWindow:-1".
        /// </summary>
        public override string ToString()
        {
            return "MaxConcurrentRequests:" + this.MaxConcurrentRequests +
                " MaxRequestsTimeWindow:" + this.MaxRequestsPerTimeWindow +
                " TimeWindow:" + (this.TimeWindow != TimeSpan.MinValue ? this.TimeWindow.ToString() : "-1");
        }

    }
}
