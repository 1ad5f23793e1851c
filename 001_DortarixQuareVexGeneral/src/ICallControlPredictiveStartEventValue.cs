/*
 * Predictive start event value that adds only the remote SIP call ID.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlPredictiveStartEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        string RemoteSIPCallID { get; }
	}

}
