using System.Collections.Generic;
using System.Data;
using Dortarix.QuareVex.General.Statistics.Serialization;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>
	/// Result table of a statistical data provider.
	/// </summary>
	public interface ISDPDataTable
	{
		/// <summary>
		/// The underlying data table.
		/// </summary>
		DataTable DataTable { get; }

		/// <summary>
		/// The data table type.
		/// </summary>
		SDPDataTableType DataTableType { get; set; }

		/// <summary>
		/// Name of the column holding the row identifiers.
		/// </summary>
		string IDsColumnName { get; set; }

		/// <summary>
		/// Exception raised while running the query, if any.
		/// </summary>
		StatisticsException StatisticsException { get; set; }

		/// <summary>
		/// Rows of the underlying data table.
		/// </summary>
		DataRowCollection DataTableRows { get; }

		/// <summary>
		/// Definition of the row identifiers.
		/// </summary>
		SDPRowsIDsDefinition RowsIDsDefinition { get; set; }

		/// <summary>
		/// Definition of the row identifiers of the second entity.
		/// </summary>
		SDPRowsIDsDefinition RowsIDsDefinitionSecondEntity { get; set; }

		/// <summary>
		/// Initializes the rows with the given identifiers.
		/// </summary>
		/// <param name="dataProviderIDs">The row identifiers.</param>
		void InitializeRowsIDs(List<int> dataProviderIDs);

		/// <summary>
		/// Initializes the rows with the given combined identifiers.
		/// </summary>
		/// <param name="combinedIDs">The combined identifiers.</param>
		/// <param name="columnCombinedIDs">Name of the column of the combined identifiers.</param>
		void InitializeRowsIDs(Dictionary<int, List<int>> combinedIDs, string columnCombinedIDs);

		/// <summary>
		/// Initializes the rows according to the given definition.
		/// </summary>
		/// <param name="rowsDefinition">The rows definition.</param>
		void InitializeRowsIDs(SDPRowsIDsDefinition rowsDefinition);

		/// <summary>
		/// Initializes the rows with the given names.
		/// </summary>
		/// <param name="dataProviderNames">The row names.</param>
		void InitializeRowsNames(List<string> dataProviderNames);
	}
}
