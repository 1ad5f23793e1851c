/*
 * Adds social-network operations to IMessageStateless, keyed like the base by interactionID,
 * interactionLegID and an IMessage proxy. All members are void and take a RemoteCallBackHandler
 * and a state object, including the Get queries.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface ITwitterStateless : IMessageStateless
	{
		void GetActiveUser(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetFriendship(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetTweet(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetDirectMessage(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		void GetConversation(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);

		/// <summary>
		/// Reply and SendDirectMessage have the same signature, with the text passed in a string
		/// named reply.
		/// </summary>
		void Reply(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string reply);

		void SendDirectMessage(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state, string reply);

		void Retweet(int interactionID, int interactionLegID, IMessage messageProxy, RemoteCallBackHandler cb, object state);
	}
}
