using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic Results for Monitoring Total Agents Ready,
	/// Total Agents Busy, Total Sessions Assigned and Total Sessions Distributing.</para>
	/// </summary>
	public interface IStatisticsMonitor
	{
		/// <summary>
		/// <para>Gets Total Agents Busy.</para>
		/// </summary>
		int AgentsBusy { get;}

		/// <summary>
		/// <para>Gets Total Agents Ready.</para>
		/// </summary>
		int AgentsReady { get;}

		/// <summary>
		/// <para>Gets Total Number of Sessions currently Assigned.</para>
		/// <para>Assigned Sessions are sessions that are assigned but not in distribution process.</para>
		/// </summary>
		int SessionsAssigned { get;}

		/// <summary>
		/// <para>Gets Total Number of Sessions currently Distributing.</para>
		/// </summary>
		int SessionsDistributing { get;}

		/// <summary>
		/// <para>Gets Total Number of Sessions currently Starting.</para>
		/// </summary>
		int SessionsStarting { get; }
		
		/// <summary>
		/// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
		/// </summary>
		Serialization.StatisticsException NotReadyToAnswerException  { get; }
	}

}
