/*
 * Routing event value that adds the remote SIP call ID and a raw SIPData string.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlRoutingEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        string RemoteSIPCallID { get; }
        string SIPData { get; }

	}

}
