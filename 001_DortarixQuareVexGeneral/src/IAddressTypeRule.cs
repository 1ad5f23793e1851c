/*
 * Declares a rule per address type that sets how retries behave after each call outcome (busy, no
 * answer, rejected, voice mail and so on). For each outcome it carries a priority adjustment, a
 * maximum try count, a retry delay and a flag for counting tries toward a total. It also holds a
 * start and end date, weekly schedules and a set of excluded days. The interface holds data only,
 * so whatever consumes it decides how these values combine.
 */
using System;
using System.Collections.Generic;
namespace Dortarix.QuareVex.General
{
	public interface IAddressTypeRule
	{
		string AddressType { get; }

		int AddressTypeID { get; }

		short AddressTypePriority { get; }

		int AddressTypeRuleID { get; }

		/// <summary>
		/// Each outcome gets one priority adjustment, and the same outcome names recur in the
		/// MaxTries, RetryAfter and TriesCountForTotal groups below, so adding an outcome means
		/// adding a member to every group.
		/// </summary>
		short AdjustPriorityOnBusy { get; }

		short AdjustPriorityOnCancelled { get; }

		short AdjustPriorityOnInvalidNumber { get; }

		short AdjustPriorityOnOperationError { get; }

		short AdjustPriorityOnTopPriority { get; }

		short AdjustPriorityOnNoAnswer { get; }

		short AdjustPriorityOnNotReachable { get; }

		short AdjustPriorityOnNuisance { get; }

		short AdjustPriorityOnOther { get; }

		short AdjustPriorityOnRejected { get; }

		short AdjustPriorityOnVoiceMail { get; }

		/// <summary>
		/// Implementers must supply a setter for every member declared with set, but only a getter
		/// where none is declared, as here.
		/// </summary>
		short MaxTriesBusy { get; }

		short MaxTriesCancelled { get; set; }

		short MaxTriesTopPriority { get; set; }

		short MaxTriesInvalidNumber { get; set; }

		short MaxTriesOperationError { get; set; }

		short MaxTriesNoAnswer { get; set; }

		short MaxTriesNotReachable { get; set; }

		short MaxTriesNuisance { get; set; }

		short MaxTriesOther { get; set; }

		short MaxTriesRejected { get; set; }

		short MaxTriesVoiceMail { get; set; }

		InteractionMediaType MediaType { get; set; }

		/// <summary>
		/// Retry delays are int, while priorities and try limits are short, and this interface
		/// fixes no time unit for them.
		/// </summary>
		int RetryAfterBusy { get; set; }

		int RetryAfterCancelled { get; }

		int RetryAfterInvalidNumber { get; }

		int RetryAfterOperationError { get; }

		int RetryAfterTopPriority { get; }

		int RetryAfterNoAnswer { get; set; }

		int RetryAfterNotReachable { get; set; }

		int RetryAfterNuisance { get; set; }

		int RetryAfterOther { get; set; }

		int RetryAfterRejected { get; set; }

		int RetryAfterVoiceMail { get; set; }

		bool TriesCountForTotalBusy { get; set; }

		bool TriesCountForTotalNoAnswer { get; set; }

		bool TriesCountForTotalRejected { get; set; }

		bool TriesCountForTotalInvalidNumber { get; set; }

		bool TriesCountForTotalOther { get; set; }

		bool TriesCountForTotalNuisance { get; set; }

		bool TriesCountForTotalCancelled { get; set; }

		bool TriesCountForTotalVoiceMail { get; set; }

		bool TriesCountForTotalNotReachable { get; set; }

		bool TriesCountForTotalTopPriority { get; set; }

		bool TriesCountForTotalOperationError { get; set; }

		DateTime StartDate { get; set; }

		DateTime EndDate { get; set; }

		/// <summary>
		/// Each schedule gives one day of the week with a start and end time of day.
		/// </summary>
		List<IAddressTypeRuleSchedule> AddressTypeRuleSchedules { get; set; }

		/// <summary>
		/// As a HashSet, adding the same DateTime twice keeps one entry, and lookups compare the
		/// full DateTime value, time part included, so a day with a nonzero time does not match the
		/// same day at midnight.
		/// </summary>
		HashSet<DateTime> DaysOut { get; set; }
	}
}
