/*
 * Defines the base set of statistics accepted by providers derived from it: totals, maximums,
 * averages and counts for states such as ready, talk, hold and wrap-up, plus handled and dialed
 * interaction totals, available skills and a name. GetValidVariables hands out that set as a fresh
 * dictionary with every entry mapped to true, and CheckVariable answers whether one variable
 * belongs to it. Both list the same 52 variables in different orders, so they must be edited
 * together. Derived classes extend the set by adding to the returned dictionary and by falling
 * back to this CheckVariable for cases they do not handle.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>Base class for all statistical data providers.</summary>
	[Serializable]
	public abstract class CommonStatisticalDataProvider : StatisticalDataProvider
	{
		/// <summary>
		/// This constructor fixes no table type itself; the concrete subclass chooses the
		/// SDPDataTableType, which is passed unchanged to StatisticalDataProvider.
		/// </summary>
		protected CommonStatisticalDataProvider(SDPDataTableType type) : base(type)
		{
		}

		/// <summary>Gets a list with the valid variables for the current SDP.</summary>
		/// <returns>List with the valid variables.</returns>
		public override Dictionary<SDPVariable, bool> GetValidVariables()
		{
			// A new dictionary is built on every call, so a derived class such as
			// CombinedStatisticalDataProvider can add entries without changing what later calls
			// return. Dictionary.Add throws ArgumentException for a key already present, so an
			// override must not add any key listed here again.
			return new Dictionary<SDPVariable, bool> { 
				{SDPVariable.AlertingTimeTotal, true},
				{SDPVariable.AlertingTimeMax, true},
				{SDPVariable.AlertingTimeAvg, true},
				{SDPVariable.AlertingTimeCount, true},
				{SDPVariable.AvailableTimeTotal, true},
				{SDPVariable.AvailableTimeMax, true},
				{SDPVariable.AvailableTimeAvg, true},
				{SDPVariable.AvailableTimeCount, true},
				{SDPVariable.HandledAlertingTimeTotal, true},
				{SDPVariable.HandledAlertingTimeMax, true},
				{SDPVariable.HandledAlertingTimeAvg, true},
				{SDPVariable.HandledAlertingTimeCount, true},
				{SDPVariable.AbandonedAlertingTimeTotal, true},
				{SDPVariable.AbandonedAlertingTimeMax, true},
				{SDPVariable.AbandonedAlertingTimeAvg, true},
				{SDPVariable.AbandonedAlertingTimeCount, true},
				{SDPVariable.ManualTalkTimeTotal, true},
				{SDPVariable.ManualTalkTimeMax, true},
				{SDPVariable.ManualTalkTimeAvg, true},
				{SDPVariable.ManualTalkTimeCount, true},
				{SDPVariable.HoldTimeTotal, true},
				{SDPVariable.HoldTimeMax, true},
				{SDPVariable.HoldTimeAvg, true},
				{SDPVariable.HoldTimeCount, true},
				{SDPVariable.InteractionsDialedTotal, true},
				{SDPVariable.InteractionsHandledTotal, true},
				{SDPVariable.NotReadyTimeTotal, true},
				{SDPVariable.NotReadyTimeMax, true},
				{SDPVariable.NotReadyTimeAvg, true},
				{SDPVariable.NotReadyTimeCount, true},
				{SDPVariable.ReadyTimeTotal, true},
				{SDPVariable.ReadyTimeMax, true},
				{SDPVariable.ReadyTimeAvg, true},
				{SDPVariable.ReadyTimeCount, true},
				{SDPVariable.SkillsAvailable, true},
				{SDPVariable.SupervisorHelpTimeTotal, true},
				{SDPVariable.SupervisorHelpTimeMax, true},
				{SDPVariable.SupervisorHelpTimeAvg, true},
				{SDPVariable.SupervisorHelpTimeCount, true},
				{SDPVariable.TalkTimeTotal, true},
				{SDPVariable.TalkTimeMax, true},
				{SDPVariable.TalkTimeAvg, true},
				{SDPVariable.TalkTimeCount, true},
				{SDPVariable.WaitingTimeTotal, true},
				{SDPVariable.WaitingTimeMax, true},
				{SDPVariable.WaitingTimeAvg, true},
				{SDPVariable.WaitingTimeCount, true},
				{SDPVariable.WrapupTimeTotal, true},
				{SDPVariable.WrapupTimeMax, true},
				{SDPVariable.WrapupTimeAvg, true},
				{SDPVariable.WrapupTimeCount, true},
				{SDPVariable.Name, true}
				};
		}

		/// <summary>Checks if the variable ir valid for the current SDP.</summary>
		/// <param name="variable">Variable to be checked.</param>
		/// <returns>Variable is valid or not.</returns>
		protected override bool CheckVariable(SDPVariable variable)
		{
			// Any variable not named below is rejected, including the four preview-time variables,
			// which CombinedStatisticalDataProvider accepts itself before it delegates here.
			switch (variable)
			{
				case SDPVariable.NotReadyTimeTotal:
				case SDPVariable.NotReadyTimeMax:
				case SDPVariable.NotReadyTimeAvg:
				case SDPVariable.NotReadyTimeCount:
				case SDPVariable.ReadyTimeTotal:
				case SDPVariable.ReadyTimeMax:
				case SDPVariable.ReadyTimeAvg:
				case SDPVariable.ReadyTimeCount:
				case SDPVariable.AvailableTimeTotal:
				case SDPVariable.AvailableTimeMax:
				case SDPVariable.AvailableTimeAvg:
				case SDPVariable.AvailableTimeCount:
				case SDPVariable.WaitingTimeTotal:
				case SDPVariable.WaitingTimeMax:
				case SDPVariable.WaitingTimeAvg:
				case SDPVariable.WaitingTimeCount:
				case SDPVariable.AlertingTimeTotal:
				case SDPVariable.AlertingTimeMax:
				case SDPVariable.AlertingTimeAvg:
				case SDPVariable.AlertingTimeCount:
				case SDPVariable.TalkTimeTotal:
				case SDPVariable.TalkTimeMax:
				case SDPVariable.TalkTimeAvg:
				case SDPVariable.TalkTimeCount:
				case SDPVariable.WrapupTimeTotal:
				case SDPVariable.WrapupTimeMax:
				case SDPVariable.WrapupTimeAvg:
				case SDPVariable.WrapupTimeCount:
				case SDPVariable.HoldTimeTotal:
				case SDPVariable.HoldTimeMax:
				case SDPVariable.HoldTimeAvg:
				case SDPVariable.HoldTimeCount:
				case SDPVariable.SupervisorHelpTimeTotal:
				case SDPVariable.SupervisorHelpTimeMax:
				case SDPVariable.SupervisorHelpTimeAvg:
				case SDPVariable.SupervisorHelpTimeCount:
				case SDPVariable.HandledAlertingTimeTotal:
				case SDPVariable.HandledAlertingTimeMax:
				case SDPVariable.HandledAlertingTimeAvg:
				case SDPVariable.HandledAlertingTimeCount:
				case SDPVariable.AbandonedAlertingTimeTotal:
				case SDPVariable.AbandonedAlertingTimeMax:
				case SDPVariable.AbandonedAlertingTimeAvg:
				case SDPVariable.AbandonedAlertingTimeCount:
				case SDPVariable.ManualTalkTimeTotal:
				case SDPVariable.ManualTalkTimeMax:
				case SDPVariable.ManualTalkTimeAvg:
				case SDPVariable.ManualTalkTimeCount:
				case SDPVariable.InteractionsHandledTotal:
				case SDPVariable.InteractionsDialedTotal:
				case SDPVariable.SkillsAvailable:
				case SDPVariable.Name:
					// The order of the cases has no effect. What matters is that this set equals
					// the dictionary keys above; for example, TalkTimeAvg appears in both, so both
					// methods report it as valid.
					return true;
				default:
					// Returning false here, instead of delegating, ends the chain: this class
					// never consults StatisticalDataProvider's own check.
					return false;
			}
		}
	}
}
