/*
 * Stands for one Twitter interaction on the client side and forwards its actions to a remote
 * stateless component. Each action sends the interaction ID, the leg ID and the inherited proxy
 * field along with its callback and state, so the remote side is told which interaction to act on.
 * One constructor builds the object from message details with the media type fixed to Twitter.
 * Another wraps an existing ITwitter and copies its Type. Type is the only value this class adds
 * to serialization.
 */
using System;
using Dortarix.Tools;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    /// <summary>
    /// Represents a stateful Twitter Message object 
    /// </summary>
    [Serializable]
    public class TwitterProxy : MessageProxy<ITwitterStateless>, ITwitter
    {
        /// <summary>
        /// Short form that passes null for the separate address and display-name parts of sender
        /// and recipient, and -1 for transferredFrom.
        /// </summary>
        public TwitterProxy(int interactionID, int interactionLegID, DateTime arrivalDate,
            string from, string to, string uri, string baseDisplayUrl, TwitterType type,
            IComponent socialComponent, IPVersion ipVersion) :
            this(interactionID, interactionLegID, arrivalDate, from, null, null, to, null, null, uri, baseDisplayUrl, type, socialComponent, ipVersion, -1)
        {

        }

        /// <summary>
        /// Passes 2037 as the component ID, the same value MessageControlProxy gives its base.
        /// </summary>
        public TwitterProxy(int interactionID, int interactionLegID, DateTime arrivalDate,
            string from, string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName,
            string uri, string baseDisplayUrl, TwitterType type, IComponent socialComponent, IPVersion ipVersion, int transferredFrom) :
            base(interactionID, interactionLegID, InteractionMediaType.Twitter, 2037, arrivalDate, from, fromAddress, fromDisplayName,
                to, toAddress, toDisplayName, uri, baseDisplayUrl, ipVersion, socialComponent, transferredFrom)
        {
            Type = type;
        }

        public TwitterProxy(int interactionID, int interactionLegID, int componentID, ITwitter innerProxyTwitter) :
            base(interactionID, interactionLegID, InteractionMediaType.Twitter, componentID, innerProxyTwitter)
        {
            // With a null innerProxyTwitter, Type keeps the enum's default zero value.
            if (innerProxyTwitter != null)
            {
                Type = innerProxyTwitter.Type;
            }
        }

        protected TwitterProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Reads the key Type that GetObjectData writes; the base constructor restores
            // everything else.
            Type = (TwitterType)info.GetValue("Type", typeof(TwitterType));
        }

        public decimal UserID { get; private set; }
        public decimal TweetID { get; private set; }

        public TwitterType Type { get; private set; }

        public override string DisplayURL
        {
            get
            {
                // The appended text starts with &, so it lands in the query only if
                // base.DisplayURL already has a ?. Example: base path /app/ with query ?x=1 and
                // IDs 5 and 2 gives query ?x=1&social=5-2&mode=script, and the next line makes the
                // path /app/TwitterScript.aspx.
                var uriBuilder = new UriBuilder(base.DisplayURL + string.Format("&social={0}-{1}", InteractionID, InteractionLegID) + "&mode=script");
                uriBuilder.Path = uriBuilder.Path + "TwitterScript.aspx";
                return uriBuilder.ToString();
            }
        }

        #region ITwitter Members

        public void GetActiveUser(RemoteCallBackHandler cb, object state)
        {
            // InteractionID, InteractionLegID, proxy, cb, state is the argument order shared by
            // every action in this region. It must match the remote signature, and cb receives the
            // result.
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }

        public void GetFriendship(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }

        public void GetTweet(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }

        public void GetDirectMessage(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }

        public void GetConversation(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }

        public void Reply(RemoteCallBackHandler cb, object state, string reply)
        {
            // Reply and SendDirectMessage add the text after cb and state, the only actions here
            // with a fourth payload value.
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state, reply);
        }

        public void SendDirectMessage(RemoteCallBackHandler cb, object state, string reply)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state, reply);
        }

        public void Retweet(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }
        #endregion

        #region IMessage Members

        /// <summary>
        /// new hides the inherited GetOperations, so a call through a MessageProxy-typed reference
        /// still runs the base version. This one passes IMessageStateless as the type argument
        /// instead of ITwitterStateless.
        /// </summary>
        public new void GetOperations(RemoteCallBackHandler cb, object state)
        {
            this.AsyncRequest<IMessageStateless>(System.Reflection.MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
        }
        #endregion

        #region ISerializable Members
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base writes its entries first; then Type is added under the key the
            // deserialization constructor reads.
            base.GetObjectData(info, context);
            info.AddValue("Type", Type);
        }
        #endregion
    }
}
