namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistics Results of Agent Business Outcomes</para>
	/// </summary>
	public interface IStatisticsBusinessOutcome
	{
		/// <summary>
		/// <para>Gets Business Outcome.</para>
		/// </summary>
		int BusinessOutcome {get;}

		/// <summary>
		/// <para>Gets Average Time for Business Outcome.</para>
		/// </summary>
		double AverageTime {get;}

		/// <summary>
		/// <para>Gets Average When typed or Includes time when a Business Oucome was typed and when it was saved.</para>
		/// </summary>
		double AverageTimeAfterTyped {get;}

		/// <summary>
		/// <para>Gets the Number of Sessions that have this Business Outcome.</para>
		/// </summary>
		int NumberOfSessions {get;}
	}
}
