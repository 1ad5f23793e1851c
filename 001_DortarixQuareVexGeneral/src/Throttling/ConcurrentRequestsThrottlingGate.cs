/*
 * Caps concurrent requests through the base gate and estimates throughput as that cap divided by
 * the average execution time.
 */
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Throttling
{
	/// <summary>
	/// Specific gate that limits the number of concurrent requests processed at a given time
	/// </summary>
	public class ConcurrentRequestsThrottlingGate : ThrottlingGate
	{
		public int MaxConcurrentRequests { get; private set; }

		public ConcurrentRequestsThrottlingGate(int maxConcurrentRequests, IThrottlingGate nextGate, string name, IThrottlingGate oldGate,
			TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
			: base(maxConcurrentRequests, nextGate, name, oldGate, writeAllDelegate, workDispatcher)
		{
			this.MaxConcurrentRequests = maxConcurrentRequests;
		}

		protected override double RequestsPerSecond {
			get {
				double averageMs = AverageExecutionTime;
				// The average is in milliseconds, so dividing it by 1000 gives seconds. A cap of
				// 10 with a 250 ms average gives 10 / 0.25 = 40 requests per second. An average of
				// 0 gives positive infinity under double division.
				return this.MaxConcurrentRequests/(averageMs/1000d);
			}
		}
	}
}
