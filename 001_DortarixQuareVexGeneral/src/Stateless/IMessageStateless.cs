/*
 * The base message operations, inherited by the email, Facebook and Twitter interfaces. Each is
 * keyed by interactionID, interactionLegID and an IMessage proxy. Deliver, Clone and Unshelve
 * return an IMessage, and every other member is void. All members except Clone take a
 * RemoteCallBackHandler and a state object.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IMessageStateless
	{
		/// <summary>
		/// Obsolete with no message and no error flag, so callers get only a warning. The overload
		/// below adds acceptTimeout.
		/// </summary>
		[Obsolete()]
		IMessage Deliver(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		IMessage Deliver(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, int acceptTimeout);

		void Reject(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Accept(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Cancel(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Done(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Shelve(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		IMessage Clone(int interactionID, int interactionLegID, IMessage messageProxy);

		void Transfer(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, IService service);

		IMessage Unshelve(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetOperations(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Enqueue(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);
	}
}
