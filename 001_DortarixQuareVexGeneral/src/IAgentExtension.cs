/*
 * Declares a SIP extension bound to a user, with its site, a hard phone flag, a remoting callback,
 * the previous SIP address and a sequence number.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentExtension
	{
		string SipAddress { get; }

		int UserID { get; }

		string DisplayName { get; }

		int SiteID { get; }

		bool Hardphone { get; }

		RemoteCallBackHandler RemotingHandler { get; }

		string PreviousSipAddress { get; }

		long Sequencer { get; }
	}
}
