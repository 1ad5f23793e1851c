/*
 * Base of the call-control event values: state and attribute, call data, an ICanDo of permitted
 * operations, the call, its SIP address and an integer external context.
 */
using System;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlStateChangedEventValue : ICommonEventValue
	{
		NotificationCallState State { get; }
		NotificationStateAttribute Attribute {get;}
		ICallData CallData { get; }
        ICanDo CanDo { get; }
        ICall Call { get; }
        string SIPAddress { get; }
        int ExternalContext { get; }

		string AttributeToString();
	}

}
