/*
 * Phone-operation request: an ICall, a CanDoOperationType and a destination string, with no
 * UTCOperationDate timestamp.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlPhoneOperationRequestedEventValue
	{
        ICall Call { get; }
		CanDoOperationType OperationType { get; }
		string Destination { get; }
	}
}
