using System;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Quarevex address together with its media, its scheduling and its time zone.
	/// </summary>
	public interface IContactAddress
	{
		string Address { get; } 
		string Type { get; }
        InteractionMediaType Media { get; }
        bool OnSchedule { get; }
        /// <summary>
        /// Upcoming schedule times are given as a list; they are read with Timezone.
        /// </summary>
        List<DateTime> NextSchedule { get; }
        TimeZoneInfo Timezone { get; }
	}
}
