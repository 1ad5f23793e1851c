/*
 * Held-call event value: the shared state-change fields plus an ExtendingSIPAddress string.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlHeldEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        string ExtendingSIPAddress { get; }
	}

}
