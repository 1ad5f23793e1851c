/*
 * Sizes per-server call capacity. Each Calculate method turns agent, queue, IVR and percentage
 * inputs into a raw call count, and BaseCallsCalculation adds 10% headroom and scales the result
 * by the server's share of the total weight. Balance picks a random URL, and GCD reduces an array
 * of integers with Euclid's algorithm.
 */
using System;
using System.Linq;

namespace Dortarix.Tools
{
    public class CalculatorHelper
    {
        private static Random rnd = new Random();
        /// <summary>
        /// For example, 50 raw calls grow to 55, and with several servers and weight 2 of a total
        /// of 5 that becomes 22. With a single server the weight is ignored. With several servers
        /// and a zero total the result is 0, which also avoids dividing by zero. Convert.ToInt32
        /// rounds to nearest, with halves going to even.
        /// </summary>
        public static int BaseCallsCalculation(float sum, int numOfServers, int weight, int weightTotal)
        {
            //if there is more than one server and the weight total is set to zero, the server will have set to 0
            if ((weightTotal == 0) && (numOfServers > 1))
            {
                return 0;
            }

            //grow by 10%
            sum *= 1.1f;

            if (numOfServers > 1)
            {
                sum *= (float)weight / (float)weightTotal;
            }

            return Convert.ToInt32(sum);
        }

        public static int CalculateMaxNumberOfCallsPark(int numOfAgents, int queueSize, int outboundIvrChannels, int videoCalls, int numOfServers, int weight, int weightTotal)
        {
            // calculate raw value
            float numCalls = numOfAgents + queueSize + outboundIvrChannels;

            return BaseCallsCalculation(numCalls, numOfServers, weight, weightTotal);
        }

        public static int CalculateMaxNumberOfCallsRecord(int numOfAgents, int queueSize, int outboundIvrChannels, int videoCalls, int percentageRecordedCalls, int numOfServers, int weight, int weightTotal)
        {
            // calculate raw value
            float numCalls = 2 * ((float)percentageRecordedCalls / 100) * (numOfAgents + queueSize + outboundIvrChannels);

            return BaseCallsCalculation(numCalls, numOfServers, weight, weightTotal);
        }

        public static int CalculateMaxNumberOfCallsListenIn(int numOfAgents, int percentageListenInCalls, int numOfServers, int weight, int weightTotal)
        {
            // calculate raw value
            float numCalls = 3 * ((float)percentageListenInCalls / 100) * numOfAgents;

            return BaseCallsCalculation(numCalls, numOfServers, weight, weightTotal);
        }

        public static int CalculateMaxNumberOfCallsConference(int numOfAgents, int percentageConferenceCalls, int numOfServers, int weight, int weightTotal)
        {
           // Conference capacity uses the listen-in formula unchanged.
           return CalculateMaxNumberOfCallsListenIn(numOfAgents, percentageConferenceCalls, numOfServers, weight, weightTotal);
        }

        public static int CalculateExtraVideoSessions(int numOfAgents, int queueSize, int outboundIvrChannels, int videoCalls, int numOfServers, int weight, int weightTotal)
        {
            // calculate raw value
            float numCalls = ((float)videoCalls / 100) * numOfAgents + queueSize + outboundIvrChannels;

            return BaseCallsCalculation(numCalls, numOfServers, weight, weightTotal);
        }

        public static string Balance(string[] urls)
        {
           if (urls != null && urls.Length > 0)
           {
               // The upper bound is exclusive, so every index in the array can be picked. A null
               // or empty input returns null.
               int index = rnd.Next(0, urls.Length);
               return urls[index];
           }
            return null;
              
        }

        #region GCD
        public static int GCD(int[] numbers)
        {
            // Aggregate throws on an empty array. For {12, 18} the pairs go 12,18 then 18,12 then
            // 12,6 then 6,0, returning 6.
            return numbers.Aggregate(GCD);
        }

        private static int GCD(int a, int b)
        {
            while (true)
            {
                if (b == 0) return a;
                var a1 = a;
                a = b;
                b = a1 % b;
            }
        }
        #endregion
    }
}
