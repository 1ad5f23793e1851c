using System;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Statistics.Serialization;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic Results of Create, Connect, Abandons, NonConnects and Business Outcomes Times for Predictive Sessions.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider ServicePredictiveSessionsSDPDT to create queries to StatisticsService.", true)]
	public interface IStatisticsPredictive
	{
	    /// <summary>
	    /// <para>Gets Statistics Exception if another Statistics Call is still requesting a result from Stats Service.</para>
	    /// </summary>
	    Serialization.StatisticsException NotReadyToAnswerException { get; }

	    /// <summary>
	    /// <para>Gets Tries busy.</para>
	    /// </summary>
	    int TriesBusy {get;}

		/// <summary>
		/// <para>Gets Average Call Setup busy.</para>
		/// </summary>
		double AverageCallSetupBusy {get;}

		/// <summary>
		/// <para>Gets Tries no answer.</para>
		/// </summary>
		int TriesNoAnswer {get;}

		/// <summary>
		/// <para>Gets Average Call Setup no answer.</para>
		/// </summary>
		double AverageCallSetupNoAnswer {get;}

		/// <summary>
		/// <para>Gets Tries Invalid Numbers.</para>
		/// </summary>
		int TriesInvalidNumber {get;}

		/// <summary>
		/// <para>Gets Average Call Setup Invalid Numbers.</para>
		/// </summary>
		double AverageCallSetupInvalidNumber {get;}

		/// <summary>
		/// <para>Gets Tries Fax.</para>
		/// </summary>
		int TriesFax {get;}

		/// <summary>
		/// <para>Gets Average Call Setup Fax.</para>
		/// </summary>
		double AverageCallSetupFax {get;}

		/// <summary>
		/// <para>Gets Tries Voice Mail.</para>
		/// </summary>
		int TriesVoiceMail {get;}

		/// <summary>
		/// <para>Gets Average Call Setup Voice Mail.</para>
		/// </summary>
		double AverageCallSetupVoiceMail {get;}

		/// <summary>
		/// <para>Gets Tries Connected.</para>
		/// </summary>
		int TriesConnected {get;}

		/// <summary>
		/// <para>Gets Average Call Setup Connected.</para>
		/// </summary>
		double AverageCallSetupConnected {get;}

		/// <summary>
		/// <para>Gets Connected Calls Percentage.</para>
		/// </summary>
		double ConnectedCallsPercentage {get;}

		/// <summary>
		/// <para>Gets Nuisance Interactions.</para>
		/// <para>Caters only for Telephony Media Type</para>
		/// </summary>
		int NuisanceInteractions {get;}

		/// <summary>
		/// <para>Gets Agents Ready.</para>
		/// </summary>
		int AgentsReady {get;}

		/// <summary>
		/// <para>Gets this class Set Statistics Business Outcomes Dictionary.</para>
		/// <para>With key of BusinessOutcome and StatisticsBusinessOutcome Object for its Value.</para>
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set is used by Statistics to create result object.")]
		Dictionary<string, StatisticsBusinessOutcome> StatisticsBusinessOutcomes {get; set;}

		/// <summary>
		/// <para>Method to Get Average Time for a Specific Business Outcome</para>
		/// </summary>
		double GetAverageTime(string businessOutcome);

		/// <summary>
		/// <para>Method to Get Average After Typed Time for a Specific Business Outcome</para>
		/// </summary>
		double  GetAverageTimeAfterTyped(string businessOutcome);
	}
}
