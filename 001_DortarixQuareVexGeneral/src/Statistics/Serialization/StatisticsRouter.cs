using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics router</summary>
    [Serializable]
    public class StatisticsRouter : IStatisticsRouter
    {
        /// <summary>Constructor</summary>
        public StatisticsRouter() { }

        /// <summary>Constructor</summary>
        /// <param name="error">Statistics exception error</param>
        /// <param name="message">Message</param>
        public StatisticsRouter(StatisticsExceptionError error, string message)
        {            
            // On error the counters keep their default values, so NotReadyToAnswerException must
            // be checked first.
            NotReadyToAnswerException = new StatisticsException(error, message);            
        }

        /// <summary>Agents ready</summary>
        public int AgentsReady
        {
            get;
            set;
        }

        /// <summary>Average service time (in minutes)</summary>
        public double AvgServiceTime
        {
            get;
            // The value is in minutes, not seconds.
            set;
        }

        /// <summary>Calls per second</summary>
        /// <remarks>This get's set only for the key service, not skilled services</remarks>
        public double CallsPerSec
        {
            get;
            set;
        }

        /// <summary>Not ready to answer service exception</summary>
        public StatisticsException NotReadyToAnswerException
        {
            get;
            set;
        }
    }
}
