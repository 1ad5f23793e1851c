using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>Base class for all combined statistical data providers.</summary>
	[Serializable]
	public abstract class CombinedStatisticalDataProvider : CommonStatisticalDataProvider
	{
		/// <summary>
		/// Combined providers start with no explicit row IDs for the second entity, so the table
		/// built from them treats the second entity's rows as not yet defined.
		/// </summary>
		protected CombinedStatisticalDataProvider(SDPDataTableType type) : base(type)
		{
			RowsIDsDefinitionSecondEntity = SDPRowsIDsDefinition.None;
		}

		/// <summary>Identifies whether the rows's IDs of the second entity have been defined explicitly or not.</summary>
		public SDPRowsIDsDefinition RowsIDsDefinitionSecondEntity { get; set; }

		/// <summary>Gets a list with the valid variables for the current SDP.</summary>
		/// <returns>List with the valid variables.</returns>
		public override Dictionary<SDPVariable, bool> GetValidVariables()
		{
			// The base list is extended rather than replaced, so a combined provider offers every
			// common variable plus the preview figures. Add raises on a duplicate key, so none of
			// these four may also appear in the base list.
			Dictionary<SDPVariable, bool> variables = base.GetValidVariables();
			variables.Add(SDPVariable.PreviewTimeTotal, true);
			variables.Add(SDPVariable.PreviewTimeMax, true);
			variables.Add(SDPVariable.PreviewTimeAvg, true);
			variables.Add(SDPVariable.PreviewTimeCount, true);
			return variables;
		}

		/// <summary>Checks if the variable ir valid for the current SDP.</summary>
		/// <param name="variable">Variable to be checked.</param>
		/// <returns>Variable is valid or not.</returns>
		protected override bool CheckVariable(SDPVariable variable)
		{
			// This switch must accept the same four variables added in GetValidVariables; anything
			// else falls back to the common rules so both places stay in step.
			switch (variable)
			{
				case SDPVariable.PreviewTimeTotal:
				case SDPVariable.PreviewTimeMax:
				case SDPVariable.PreviewTimeAvg:
				case SDPVariable.PreviewTimeCount:
					return true;
				default:
					return base.CheckVariable(variable);
			}
		}
	}
}
