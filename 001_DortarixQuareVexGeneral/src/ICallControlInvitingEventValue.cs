/*
 * Inviting event value: the shared state-change fields plus remote and local SIP call IDs and a
 * SessionType.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlInvitingEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        string RemoteSIPCallID { get; }
        string LocalSIPCallID { get; }
        SessionType SessionType { get; }
	}

}
