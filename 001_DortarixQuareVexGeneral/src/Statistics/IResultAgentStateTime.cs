using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic Results of Agent State or Idle Reason and the time in that state or Reason.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IResultAgentStateTime
	{
		/// <summary>
		/// <para> Gets and Sets State (Ready or NotReady) or Reason Value.</para>
		/// </summary>
		Object StateOrReason {get; set;}

		/// <summary>
		/// <para>Gets or Sets Time the Agent was in the State of Reason.</para>
		/// <para>Time is specified in seconds.</para>
		/// </summary>
		long Time {get; set;}
	}
}
