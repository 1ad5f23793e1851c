/*
 * Declares a read-only indexed list of agent services, with a count and an untyped backing list.
 */
using System.Collections;

namespace Dortarix.QuareVex.General
{
	public interface IAgentServiceList
	{
		int Count { get; }

		IAgentService this[int index]
		{
			get;
		}

		IList AgentServices { get; }
	}
}
