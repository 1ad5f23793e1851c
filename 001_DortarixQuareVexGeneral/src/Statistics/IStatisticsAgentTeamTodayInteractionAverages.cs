using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Today Sessions Average Statistics results for the Team and Individual Agent.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsAgentTeamTodayInteractionAverages 
	{
		/// <summary>
		/// <para>Gets Statistic Results for Today Sessions Averages for an Agent.</para>
		/// </summary>
		IStatisticsTodayIteractionAverages Agent { get; }

		/// <summary>
		/// <para>Gets Statistic Results for Today Sessions Averages for an Team.</para>
		/// </summary>
		IStatisticsTodayIteractionAverages Team { get; }

		/// <summary>
		/// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
		/// </summary>
		Serialization.StatisticsException NotReadyToAnswerException  { get; }
	}
}
