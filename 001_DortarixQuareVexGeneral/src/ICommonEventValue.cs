/*
 * Timestamp shared by event values; unlike most event members, UTCOperationDate can be set.
 */
using System;

namespace Dortarix.QuareVex.General
{
	public interface ICommonEventValue
	{
        DateTime UTCOperationDate { get; set; }
	}
}
