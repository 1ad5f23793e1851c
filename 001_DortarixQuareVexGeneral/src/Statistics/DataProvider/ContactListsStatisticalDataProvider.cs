/*
 * Describes the statistics available for contact lists: a list ID and twenty-odd per-outcome
 * contact counts such as connected, busy, no answer and done. It derives directly from
 * StatisticalDataProvider, so none of the time-based variables from CommonStatisticalDataProvider
 * apply here. GetValidVariables and CheckVariable hold the same 20 variables and must be kept in
 * step.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>Class to be used to retrieve the data of the Contact Lists.</summary>
	[Serializable]
	public class ContactListsStatisticalDataProvider : StatisticalDataProvider
	{
		/// <summary>
		/// The table type is always ContactListsSDPDT; callers cannot choose another.
		/// </summary>
		public ContactListsStatisticalDataProvider() : base(SDPDataTableType.ContactListsSDPDT)
		{ }

		/// <summary>Gets a list with the valid variables for the current SDP.</summary>
		/// <returns>List with the valid variables.</returns>
		public override Dictionary<SDPVariable, bool> GetValidVariables()
		{
			// A fresh dictionary is returned on each call, with every one of the 20 entries mapped
			// to true, so changes made by a caller do not carry over to the next call.
			return new Dictionary<SDPVariable, bool> { 
				{SDPVariable.ListID, true},
				{SDPVariable.ContactConnectedCount, true},
				{SDPVariable.ContactNewCount, true},
				{SDPVariable.ContactRescheduledCount, true},
				{SDPVariable.ContactDiscardedCount, true},
				{SDPVariable.ContactBusyCount, true},
				{SDPVariable.ContactCancelledCount, true},
				{SDPVariable.ContactLocalErrorCount, true},
				{SDPVariable.ContactFaxCount, true},
				{SDPVariable.ContactHandledCount, true},
				{SDPVariable.ContactServiceUnavailableCount, true},
				{SDPVariable.ContactInvalidNumberCount, true},
				{SDPVariable.ContactNoAnswerCount, true},
				{SDPVariable.ContactNotReachableCount, true},
				{SDPVariable.ContactNuisanceCount, true},
				{SDPVariable.ContactRejectedCount, true},
				{SDPVariable.ContactVoiceMailCount, true},
				{SDPVariable.ContactOtherCount, true},
				{SDPVariable.ContactFailedCount, true},
				{SDPVariable.ContactDoneCount, true}
				};
		}

		/// <summary>Checks if the variable ir valid for the current SDP.</summary>
		/// <param name="variable">Variable to be checked.</param>
		/// <returns>Variable is valid or not.</returns>
		protected override bool CheckVariable(SDPVariable variable)
		{
			// The cases are in a different order from the dictionary above, but they name the same
			// 20 variables; a variable added to one list must also be added to the other.
			switch (variable)
			{
				case SDPVariable.ListID:
				case SDPVariable.ContactConnectedCount:
				case SDPVariable.ContactNewCount:
				case SDPVariable.ContactRescheduledCount:
				case SDPVariable.ContactDiscardedCount:
				case SDPVariable.ContactBusyCount:
				case SDPVariable.ContactCancelledCount:
				case SDPVariable.ContactLocalErrorCount:
				case SDPVariable.ContactServiceUnavailableCount:
				case SDPVariable.ContactHandledCount:
				case SDPVariable.ContactFaxCount:
				case SDPVariable.ContactInvalidNumberCount:
				case SDPVariable.ContactNoAnswerCount:
				case SDPVariable.ContactNotReachableCount:
				case SDPVariable.ContactNuisanceCount:
				case SDPVariable.ContactRejectedCount:
				case SDPVariable.ContactVoiceMailCount:
				case SDPVariable.ContactOtherCount:
				case SDPVariable.ContactFailedCount:
				case SDPVariable.ContactDoneCount:
					return true;
				default:
					// Anything outside the contact-list set, such as TalkTimeTotal, is rejected.
					return false;
			}
		}
	}
}
