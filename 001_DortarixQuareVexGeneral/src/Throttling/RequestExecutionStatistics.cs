using System;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Throttling
{
    internal class RequestExecutionStatistics: IRequestExecutionStatistics
    {

        private const double defaultExecutionTime = 10;
        
        private int executionCount = 0;
        private double executionTimeTotal = 0;

        public void SaveExecutionTime(IRequest request)
        {

            if (request == null)
            {
                throw new ArgumentNullException("request");
            }

            this.executionTimeTotal += request.ExecutionTime.TotalMilliseconds;
            ++this.executionCount;

        }
#if CODE_ANALYSIS
        [SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")]
#endif
        public double AverageExecutionTime
        {
            get
            {

                if (this.executionCount == 0)
                {
                    return RequestExecutionStatistics.defaultExecutionTime;
                }

                return this.executionTimeTotal / this.executionCount;
            }
        }
    }
}
