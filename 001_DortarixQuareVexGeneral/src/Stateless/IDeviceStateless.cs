/*
 * Device operations are named by a SIP address string plus an IDevice proxy rather than a numeric
 * ID. Two synchronous bool capability checks are paired with the Dial and SupervisorHelp actions,
 * which take a RemoteCallBackHandler and a state object.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IDeviceStateless
	{
		bool CanDoDial(string sipAddress, IDevice deviceProxy);

		bool CanDoSupervisorHelp(string sipAddress, IDevice deviceProxy);

		void Dial(string sipAddress, string toAddress, IDevice deviceProxy, RemoteCallBackHandler cb, object state, int externalFromContextID, int externalToContextID, DialParameters parameters);

		void SupervisorHelp(string sipAddress, IDevice deviceProxy, RemoteCallBackHandler cb, object state, int externalFromContextID, string sipData, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, System.Collections.ArrayList helpTo, InteractionMediaType requestedMediaType);
	}
}
