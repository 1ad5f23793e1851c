using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics today iteraction averages</summary>
    [Serializable]
    public class StatisticsTodayIteractionAverages : IStatisticsTodayIteractionAverages
    {
        /// <summary>Average talks</summary>
        private TimeSpan averageTalk;

        /// <summary>Average wrap-ups</summary>
        private TimeSpan averageWrapup;

        /// <summary>Constructor</summary>
        public StatisticsTodayIteractionAverages()
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="error">Statistics exception error type</param>
        /// <param name="message">Message</param>
        public StatisticsTodayIteractionAverages(StatisticsExceptionError error, string message)
        {
            // The property name is spelled NotReadToAnswerException, unlike the
            // NotReadyToAnswerException used by the other result types.
            this.NotReadToAnswerException = new StatisticsException(error, message);
        }

        /// <summary>Average talk plus wrap-up for today sessions </summary>
        public TimeSpan AverageSession
        {
            // This is computed on each read and not stored, for example a 3 minute talk plus a 1
            // minute wrap-up gives 4 minutes.
            get { return (this.averageTalk + this.averageWrapup); }
        }

        /// <summary>Average talk for today interactions</summary>
        public TimeSpan AverageTalk
        {
            get
            {
                return this.averageTalk;
            }
            set
            {
                this.averageTalk = value;
            }
        }

        /// <summary>Average wrap-up for today interactions</summary>
        public TimeSpan AverageWrapup
        {
            get
            {
                return this.averageWrapup;
            }
            set
            {
                this.averageWrapup = value;
            }
        }

        /// <summary>Not ready to answer service exception</summary>
        public StatisticsException NotReadToAnswerException
        {
            get;
            set;
        }
    }
}
