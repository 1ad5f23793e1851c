/*
 * How a session reaches an agent, numbered 0 to 6 and marked Serializable.
 */
using System;

namespace Dortarix.QuareVex.General
{
	[Serializable]
	public enum SessionDistribution
	{
		Default			= 0,
		Pickup			= 1,
		Push			= 2,
		Extend			= 3,
		Transfer		= 4,
        Manual          = 5,
        DirectCall      = 6
	}
}
