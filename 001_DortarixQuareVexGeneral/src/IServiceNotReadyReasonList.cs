/*
 * Read-only list of not-ready reasons with a count, indexed by position.
 */
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
	public interface IServiceNotReadyReasonList
	{
		int Count{get;}

		IServiceNotReadyReason this[int index] {get; }
	}
}
