/*
 * Declares one weekly time window: a day of the week plus start and end times of day.
 */
using System;
namespace Dortarix.QuareVex.General
{
	public interface IAddressTypeRuleSchedule
	{
		DayOfWeek DayOfWeek { get; }

		TimeSpan Start { get; }

		TimeSpan End { get; }
	}
}
