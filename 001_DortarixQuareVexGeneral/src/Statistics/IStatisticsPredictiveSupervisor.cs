using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic Results for Total Predictive Calls Queued for Supervisor.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsPredictiveSupervisor
	{
		/// <summary>
		/// <para>Gets Nuisance Ratio of Calls.</para>
		/// </summary>
		double NuisanceRatio {get;}

		/// <summary>
		/// <para>Gets Average Agent Allocation.</para>
		/// </summary>
		double AverageAgentAllocation {get;}

		/// <summary>
		/// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
		/// </summary>
		Serialization.StatisticsException NotReadyToAnswerException  { get; }
	}
}
