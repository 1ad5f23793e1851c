/*
 * Recycled event value that adds a local SIP call ID to the shared call state-change fields.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlRecycledEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        /// <returns>Return local SIPCallID if avaliable</returns>
        string LocalSIPCallID { get; }
	}

}
