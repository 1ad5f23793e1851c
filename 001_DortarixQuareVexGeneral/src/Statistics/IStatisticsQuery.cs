using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Specifies a Template to create a Statistics Query and manage</para>
	/// <para>the Result to a specific Query Request.</para>
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQuery
	{
		/// <summary>
		/// <para>Gets and Sets an unique Id for current request to use to compare result when using callback.</para>
		/// </summary>
		Object Id {get; set;}
		
		/// <summary>
		/// <para>Gets and Sets an Int Variable to enable extra for specific queries.</para>
		/// </summary>
		int Variable {get; set;}
		
		/// <summary>
		/// <para>Gets and Sets a StatisticsQueryCriteria List.</para>
		/// </summary>
		IStatisticsQueryCriteriaList CriteriaList {get; set;}
		
		/// <summary>
		/// <para>Gets and Sets Statistics Query Result in the case that the query only returns a Long as a Result.</para>
		/// </summary>
		long Result {get; set;}
		
		/// <summary>
		/// <para>Gets and Sets Statistics Query Result when the query needs to return a class object.</para>
		/// </summary>
		object ObjResult {get; set;}
		
		/// <summary>
		/// <para>Gets and Sets Statistics Exception if the query cannot be answered.</para>
		/// </summary>
        Serialization.StatisticsException QueryException { get; set; }
		
		/// <summary>
		/// <para>Clone this object.</para>
		/// </summary>
		object Clone();
	}
}
