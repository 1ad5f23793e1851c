/*
 * Offering event value: the same fields as the inviting value, plus a raw SIPData string, all
 * read-only.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlOfferingEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        string RemoteSIPCallID { get; }
        string LocalSIPCallID { get; }
        SessionType SessionType { get; }
        string SIPData { get; }		
	}
}
