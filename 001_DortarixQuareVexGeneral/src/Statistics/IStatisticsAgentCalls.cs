using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistics Results of Agent Calls for Answered Calls,
	/// Abandoned Calls, Rejected Calls and Dialed Calls.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsAgentCalls
	{
		/// <summary>
		/// <para>Gets Handled Calls/Emails/Messages.</para>
		/// </summary>
		long Handled {get;}

		/// <summary>
		/// <para>Gets Abandoned Calls/Emails/Messages.</para>
		/// </summary>
		long Abandoned {get;}

		/// <summary>
		/// <para>Gets Rejected Calls/Emails/Messages.</para>
		/// </summary>
		long Rejected {get;}

		/// <summary>
		/// <para>Gets Dialed Calls.</para>
		/// </summary>
		long Dialed {get;}
		
		/// <summary>
		/// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
		/// </summary>
        Serialization.StatisticsException NotReadyToAnswerException  { get; }
	}
}
