/*
 * Stands in on the client side for a Facebook interaction leg. It carries the message data held by
 * MessageProxy plus a FacebookType, and turns each Facebook operation into a remote request named
 * after the calling method. Every operation passes on the interaction and leg IDs, the inner
 * proxy, the callback and its state, and any message, link or id argument, and returns nothing
 * itself. Type travels through the constructors and through the pair GetObjectData and the
 * protected constructor, which must use the same key. DisplayURL extends the base URL so it points
 * at a Facebook script page for this leg.
 */
using System;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	[Serializable]
	public class FacebookProxy : MessageProxy<IFacebookStateless>, IFacebook
	{
		/// <summary>
		/// Short form for new interactions: addresses and display names are passed as null and
		/// transferredFrom as -1.
		/// </summary>
		public FacebookProxy(int interactionID, int interactionLegID, DateTime arrivalDate,
			string from, string to, string uri, string displayUrl, FacebookType type,
			IPVersion ipVersion, IComponent facebookComponent)
			: this(interactionID, interactionLegID, arrivalDate,
				   from, null, null, to, null, null, uri, displayUrl, type, ipVersion,
				   facebookComponent, -1)
		{ }

		/// <summary>
		/// Passes a fixed component ID to MessageProxy along with all the message data; only Type
		/// is stored here.
		/// </summary>
		public FacebookProxy(int interactionID, int interactionLegID, DateTime arrivalDate,
			string from, string fromAddress, string fromDisplayName,
			string to, string toAddress, string toDisplayName, string uri, string displayUrl, FacebookType type,
			IPVersion ipVersion, IComponent facebookComponent, int transferredFrom)
			: base(interactionID, interactionLegID, InteractionMediaType.Facebook, 2037,
				   arrivalDate, from, fromAddress, fromDisplayName, to, toAddress, toDisplayName, uri, displayUrl, ipVersion,
				   facebookComponent, transferredFrom)
		{
			this.Type = type;
		}

		/// <summary>
		/// Wraps an existing Facebook leg; when innerProxyFacebook is null, Type keeps its default
		/// value.
		/// </summary>
		public FacebookProxy(int interactionID, int interactionLegID, int componentID, IFacebook innerProxyFacebook)
			: base(interactionID, interactionLegID, InteractionMediaType.Facebook, componentID, innerProxyFacebook)
		{
			if (innerProxyFacebook != null)
			{
				this.Type = innerProxyFacebook.Type;
			}
		}

		/// <summary>
		/// Runs on deserialization after the base has restored its own fields, and reads the same
		/// "Type" key that GetObjectData writes.
		/// </summary>
		protected FacebookProxy(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.Type = (FacebookType)info.GetValue("Type", typeof(FacebookType));
		}

		public string PostID { get; set; }
		public string CommentID { get; set; }
		public string CommentReplyID { get; set; }

		public FacebookType Type { get; private set; }
		
		public override string DisplayURL
		{
			get
			{
				System.UriBuilder builder = new System.UriBuilder(base.DisplayURL + string.Format("&social={0}-{1}", this.InteractionID, this.InteractionLegID) + "&mode=script");
				builder.Path = builder.Path + "FacebookScript.aspx";
				return builder.ToString();
			}
		}

		/// <summary>
		/// The remote method name comes from MethodBase.GetCurrentMethod().Name, so renaming this
		/// method renames the remote call; the same holds for every operation below.
		/// </summary>
		public void GetActivePage(RemoteCallBackHandler cb, object state)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state);
		}

		public void GetPost(RemoteCallBackHandler cb, object state)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state);
		}

		public void GetPostComments(RemoteCallBackHandler cb, object state)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state);
		}

		/// <summary>
		/// The message text follows the common arguments as the last remote argument.
		/// </summary>
		public void Comment(RemoteCallBackHandler cb, object state, string message)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state, message);
		}

		public void ReplyComment(RemoteCallBackHandler cb, object state, string message)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state, message);
		}

		public void TriggerLike(RemoteCallBackHandler cb, object state)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state);
		}

		public void Share(RemoteCallBackHandler cb, object state, string message)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state, message);
		}

		public void SharedLink(RemoteCallBackHandler cb, object state, string link)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state, link);
		}

		public void DeleteComment(RemoteCallBackHandler cb, object state, string id)
		{
			this.AsyncRequest(MethodBase.GetCurrentMethod().Name, this.InteractionID, this.InteractionLegID, this.proxy, cb, state, id);
		}

		/// <summary>
		/// Unlike the operations above, this names IMessageStateless as the request's type argument
		/// instead of using the non-generic overload.
		/// </summary>
		public void GetOperations(RemoteCallBackHandler cb, object state)
		{
			this.AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, this.InteractionID,
												 this.InteractionLegID, this.proxy, cb, state);
		}

		/// <summary>
		/// Base data goes first, then Type under the key that the serialization constructor reads.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("Type", this.Type);
		}

	}
}
