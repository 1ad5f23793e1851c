using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic Results for OneAdmin Monitoring Total Agents Logged,
	/// Sessions active and Started Services.</para>
	/// </summary>
	public interface IStatisticsOneAdmin
	{
		/// <summary>
		/// <para>Gets Total Agents Logged in.</para>
		/// </summary>
		int LoggedAgents { get;}

		/// <summary>
		/// <para>Gets Started Services.</para>
		/// </summary>
		int StartedServices { get;}

		/// <summary>
		/// <para>Gets Active Sessions.</para>
		/// </summary>
		int ActiveSessions { get;}

		/// <summary>
		/// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
		/// </summary>
		Serialization.StatisticsException NotReadyToAnswerException  { get; }
	}
}
