using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Encapsulates Statistic results of Agent State and Services from Agent that are ready.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IResultAgentStateTimeServicesList
	{
		/// <summary>
		/// <para>Gets and Sets Agent Ready/Not Ready State and the time in seconds that the agent spent in that State.</para>
		/// </summary>
		Serialization.ResultAgentStateTime StateTime 
		{
			// Holds the agent's Ready or Not Ready state with the time spent in it in seconds.
			get; 
			set; 
		}

		/// <summary>
		/// <para>Gets and Sets a List of a Services that the agent is part of.</para>
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set is used by Statistics to create result object.")]
		List<int> ServicesList 
		{
			// The setter stays public so that Statistics can build the result object, as the
			// suppression says. Callers may get a list that is empty or replaced.
			get; 
			set; 
		}
	}
}
