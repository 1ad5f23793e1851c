using System;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Throttling
{
	/// <summary>
	/// Creates gates for <see cref="ThrottlingManager"/> and <see cref="ThrottlingPolicyManager"/> based on configurations.
	/// </summary>
	public static class GateFactory
	{
		public static IDoubleGate CreateDoubleGate(IThrottlingConfiguration configuration, IDoubleGate nextGate, string name,
			IDoubleGate oldGate, TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
		{
			// A double gate links to the front gate of the next one, so requests leaving it enter
			// the next double gate at its front.
			return new DoubleGate(configuration, nextGate != null ? nextGate.FrontGate : null, name, oldGate, writeAllDelegate, workDispatcher);
		}
		/// <summary>
		/// Creates an IThrottlingGate of type <see cref="ConcurrentRequestsThrottlingGate"/>
		/// </summary>
		/// <param name="configuration">Cannot be null</param>
		/// <param name="nextGate">The next gate where this one pipes into. Can be null</param>
		/// <param name="workDispatcher">The work dispatcher that will be used to process the queue; at least the default <see cref="Dortarix.QuareVex.General.ThreadPool.WorkDispatcher"/> must be provided</param>
		/// <exception cref="ArgumentNullException">configuration is null</exception>
		/// <returns>A concurrent requests throttling gate.</returns>
		public static IThrottlingGate CreateConcurrentRequestGate(IThrottlingConfiguration configuration, IThrottlingGate nextGate, string name, IThrottlingGate oldGate,
			TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
		{
			if (configuration == null) throw new ArgumentNullException("configuration");
			return new ConcurrentRequestsThrottlingGate(configuration.MaxConcurrentRequests, nextGate, name, oldGate, writeAllDelegate, workDispatcher);
		}

		/// <summary>
		/// Creates an IThrottlingGate of type <see cref="TimeWindowThrottlingGate"/> 
		/// </summary>
		/// <param name="configuration">Cannot be null</param>
		/// <param name="nextGate">The next gate where this one pipes into. Can be null</param>
		/// <param name="workDispatcher">The work dispatcher that will be used to process the queue; at least the default <see cref="Dortarix.QuareVex.General.ThreadPool.WorkDispatcher"/> must be provided</param>
		/// <returns>A time window throttling gate.</returns>
		public static IThrottlingGate CreateTimeWindowGate(IThrottlingConfiguration configuration, IThrottlingGate nextGate, string name, IThrottlingGate oldGate,
			TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
		{
			// Throws for a null configuration like the concurrent gate; the gate uses its request
			// limit and time window.
			if (configuration == null) throw new ArgumentNullException("configuration");
			return new TimeWindowThrottlingGate(configuration.MaxRequestsPerTimeWindow, configuration.TimeWindow, nextGate, name, oldGate, writeAllDelegate, workDispatcher);
		}

		/// <summary>
		/// This method is used only by the ThrottlingPolicyManager.
		/// </summary>
		/// <param name="policy">Cannot be null</param>
		/// <param name="nextGate">The next gate where this one pipes into. Can be null</param>
		/// <param name="workDispatcher">The work dispatcher that will be used to process the queue; at least the default <see cref="Dortarix.QuareVex.General.ThreadPool.WorkDispatcher"/> must be provided</param>
		/// <returns>An instance of GateSet.</returns>
		public static GateSet CreateGateSet(IThrottlingPolicy policy, GateSet nextGate, string name, GateSet oldGate,
			TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
		{
			// No argument check here; a null policy is passed to GateSet as it is.
			return new GateSet(policy, nextGate, name, oldGate, writeAllDelegate, workDispatcher);
		}
	}
}
