using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics queue</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQueue : IStatisticsQueue
    {
        /// <summary>Constructor</summary>
        public StatisticsQueue()
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="error">Statistics exception error type</param>
        /// <param name="message">Message</param>
        public StatisticsQueue(StatisticsExceptionError error, string message)
        {
            // This overload records only the error. All counts stay 0, so check the exception
            // before reading them.
            NotReadyToAnswerException = new StatisticsException(error, message);
        }

        /// <summary>Abandoned calls in queue</summary>
        public int AbandonCalls
        {
            get;
            set;
        }

        /// <summary>Calls in queue</summary>
        public int CallsInQueue
        {
            get;
            set;
        }

        /// <summary>Max time in queue</summary>
        public int MaxTimeInQueue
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

        /// <summary>Ready services count</summary>
        public int ReadyServicesCount
        {
            get;
            set;
        }
    }
}
