/*
 * Adds social-post operations to the message operations of IMessageStateless, each keyed by
 * interactionID, interactionLegID and an IMessage proxy. Every member here is void and takes a
 * RemoteCallBackHandler and a state object, so even reads such as GetPost and GetPostComments
 * return nothing directly.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IFacebookStateless : IMessageStateless
	{
		void GetActivePage(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetPost(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetPostComments(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Comment(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string message);

		void ReplyComment(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string message);

		void TriggerLike(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void Share(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string message);

		void SharedLink(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string link);

		/// <summary>
		/// The comment to delete is named by a string id, separate from the interaction
		/// identifiers.
		/// </summary>
		void DeleteComment(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string id);
	}
}
