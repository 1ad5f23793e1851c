/*
 * Base proxy for one interaction leg of any media type. It stores the message metadata locally and
 * sends each lifecycle action, such as deliver, enqueue, accept or transfer, as a remote request
 * named after the calling method. Metadata comes from explicit constructor values, from an inner
 * IMessage being wrapped, or from a SerializationInfo filled by GetObjectData, whose keys must
 * match the serialization constructor one for one. Deliver, Clone and Unshelve wait for a reply
 * and cast it to IMessage, while the other actions return nothing. DisplayURL moves the stored
 * base URL onto a component address when Component.NATClient is set.
 */
using System;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	[Serializable]
	public abstract class MessageProxy<T> : StackedProxy<T>, IMessage where T : IMessageStateless
	{
        #region Ctors

	    /// <summary>
	    /// Short form: addresses and display names are null and transferredFrom is -1.
	    /// </summary>
	    protected MessageProxy(int interactionID, int interactionLegID, InteractionMediaType interactionMediaType, int componentID,
            DateTime arrivalDate, string from, string to, string uri, string baseDisplayUrl, 
            IPVersion ipVersion, IComponent messageComponent)
            : this(interactionID, interactionLegID, interactionMediaType, componentID, arrivalDate, from, null, null, to, null, null, uri, baseDisplayUrl,
            ipVersion, messageComponent, -1) {}

        /// <summary>
        /// The base gets interactionLegID and componentID with no inner proxy, and every metadata
        /// value is stored as given.
        /// </summary>
        protected MessageProxy(int interactionID, int interactionLegID, InteractionMediaType interactionMediaType, int componentID,
            DateTime arrivalDate, string from, string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName, string uri, string baseDisplayUrl,
            IPVersion ipVersion, IComponent messageComponent, int transferredFrom)
			: base(interactionLegID, componentID, null)
		{
			InteractionID = interactionID;
            InteractionMediaType = interactionMediaType;
			ArrivalDate = arrivalDate;
			From = from;
            FromAddress = fromAddress;
		    FromDisplayName = fromDisplayName;
			To = to;
		    ToAddress = toAddress;
		    ToDisplayName = toDisplayName;
			Uri = uri;
			BaseDisplayURL = baseDisplayUrl;
			IPVersion = ipVersion;
			MessageComponent = messageComponent;
		    TransferredFrom = transferredFrom;
		}

        /// <summary>
        /// InteractionID and media type always come from the arguments. The rest is copied from
        /// innerProxyMessage only when it is non-null; otherwise strings stay null, ArrivalDate
        /// stays DateTime.MinValue and TransferredFrom stays 0, not the -1 the other constructors
        /// use.
        /// </summary>
        protected MessageProxy(int interactionID, int interactionLegID, InteractionMediaType interactionMediaType, int componentID, IMessage innerProxyMessage)
            : base(interactionLegID, componentID, innerProxyMessage)
        {
            InteractionID = interactionID;
            InteractionMediaType = interactionMediaType;
            if (innerProxyMessage != null)
            {
                ArrivalDate = innerProxyMessage.ArrivalDate;
                From = innerProxyMessage.From;
                FromAddress = innerProxyMessage.FromAddress;
                FromDisplayName = innerProxyMessage.FromDisplayName;
                To = innerProxyMessage.To;
                ToAddress = innerProxyMessage.ToAddress;
                ToDisplayName = innerProxyMessage.ToDisplayName;
                Uri = innerProxyMessage.Uri;
                BaseDisplayURL = innerProxyMessage.BaseDisplayURL;
                IPVersion = innerProxyMessage.IPVersion;
                MessageComponent = innerProxyMessage.MessageComponent;
                TransferredFrom = innerProxyMessage.TransferredFrom;
            }
        }
        #endregion

        /// <summary>
        /// Keys are looked up by name, so order does not matter, but a key missing from the stream
        /// makes SerializationInfo throw; each key read here is written by GetObjectData below.
        /// </summary>
        protected MessageProxy(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
            InteractionID = info.GetInt32("IID");
            InteractionMediaType = (InteractionMediaType) info.GetValue("IMT", typeof (InteractionMediaType));
			ArrivalDate = info.GetDateTime("ArrivalDate");
			From = info.GetString("From");
			To = info.GetString("To");
			Uri = info.GetString("Uri");
		    BaseDisplayURL = info.GetString("BaseDisplayURL");
		    IPVersion = (IPVersion) info.GetValue("IPVersion", typeof (IPVersion));
		    MessageComponent = (IComponent) info.GetValue("MessageComponent", typeof (IComponent));
		    FromAddress = info.GetString("FromAddress");
		    FromDisplayName = info.GetString("FromDisplayName");
		    ToAddress = info.GetString("ToAddress");
		    ToDisplayName = info.GetString("ToDisplayName");
		    TransferredFrom = info.GetInt32("TransferredFrom");
		}

        #region IInteractionLeg Members

        /// <summary>
        /// Reads ID from the base, which the constructors feed with interactionLegID.
        /// </summary>
        public int InteractionLegID
        {
            get { return ID; }
        }

        #endregion

		#region IMessage Members

        public int InteractionID { get; private set; }

        public InteractionMediaType InteractionMediaType { get; private set; }

        public DateTime ArrivalDate { get; private set; }

        public string From { get; protected set; }

        public string FromAddress { get; protected set; }

        public string FromDisplayName { get; protected set; }

        public string To { get; protected set; }

        public string ToAddress { get; protected set; }

        public string ToDisplayName { get; protected set; }

        public int TransferredFrom { get; protected set; }

        public string Uri { get; private set; }

        public string BaseDisplayURL { get; private set; }

		/// <summary>
		/// Unlike the other metadata, this has a public setter.
		/// </summary>
		public IComponent MessageComponent { get; set; }

		/// <summary>
		/// Returns an empty string when no base URL is stored. Otherwise it returns the base URL
		/// unchanged, unless Component.NATClient is set.
		/// </summary>
		public virtual string DisplayURL
		{
			get
			{
				string value;
				if (!String.IsNullOrEmpty(BaseDisplayURL))
				{
					value = BaseDisplayURL;
					// Keeps the path and query of the stored URL but takes scheme, host and port
					// from the component's IPv6 or IPv4 URL, chosen by IPVersion and passed
					// through CalculatorHelper.Balance. BaseDisplayURL must be an absolute URI and
					// MessageComponent must be non-null here, or this throws.
					if (Component.NATClient)
					{
						Uri url = new Uri(value);
						UriBuilder builder = IPVersion == IPVersion.IPv6 ? new UriBuilder(CalculatorHelper.Balance(MessageComponent.URLv6)) : new UriBuilder(CalculatorHelper.Balance(MessageComponent.URLv4));
						builder.Path = url.AbsolutePath;
						// Uri.Query includes the leading '?', which is cut off before assigning to
						// UriBuilder.Query; for ?a=1 the builder gets a=1.
						builder.Query = url.Query.Length > 0 ? url.Query.Substring(1) : string.Empty;
						value = builder.ToString();
					}
				}
				else
				{
					value = string.Empty;
				}
				return value;
			}
		}

        public IPVersion IPVersion { get; private set; }

        /// <summary>
        /// Waits for the remote reply and casts it to IMessage; the callback and state travel as
        /// remote arguments.
        /// </summary>
        public IMessage Deliver(RemoteCallBackHandler cb, object state)
		{
			return (IMessage)SyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID,
				InteractionLegID, proxy, cb, state);
		}

		/// <summary>
		/// acceptTimeout is sent as a remote argument. The method name is the first argument, so
		/// the request uses the overload without a transport timeout.
		/// </summary>
		public IMessage Deliver(RemoteCallBackHandler cb, object state, int acceptTimeout)
		{
			return (IMessage)SyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID,
				InteractionLegID, proxy, cb, state, acceptTimeout);
		}

		/// <summary>
		/// This action and the ones after it, up to Transfer, return no result to the caller.
		/// </summary>
		public void Enqueue(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		public void Cancel(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		public void Done(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		public void Reject(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		public void Accept(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		public void Shelve(RemoteCallBackHandler cb, object state)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state);
		}

		/// <summary>
		/// The target service is passed as the last remote argument.
		/// </summary>
		public void Transfer(RemoteCallBackHandler cb, object state, IService service)
		{
			AsyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, proxy, cb, state, service);
		}

        /// <summary>
        /// Unlike Deliver, this sends no callback or state.
        /// </summary>
        public IMessage Clone()
        {
            return (IMessage)SyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID,
                InteractionLegID, proxy);
        }

	    public IMessage Unshelve(RemoteCallBackHandler cb, object state)
		{
		    return (IMessage)SyncRequest<IMessageStateless>(MethodBase.GetCurrentMethod().Name, InteractionID,
				InteractionLegID, proxy, cb, state);
		}

		#endregion

		#region ISerializable Members

		/// <summary>
		/// Base data is written first; the keys must stay identical to those the serialization
		/// constructor reads.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
            info.AddValue("IID", InteractionID);
            info.AddValue("IMT", InteractionMediaType);
			info.AddValue("ArrivalDate", ArrivalDate);
			info.AddValue("From", From);
			info.AddValue("To", To);
			info.AddValue("Uri", Uri);
		    info.AddValue("BaseDisplayURL", BaseDisplayURL);
		    info.AddValue("IPVersion", IPVersion);
            info.AddValue("MessageComponent", MessageComponent);
		    info.AddValue("FromAddress", FromAddress);
            info.AddValue("FromDisplayName", FromDisplayName);
            info.AddValue("ToAddress", ToAddress);
            info.AddValue("ToDisplayName", ToDisplayName);
            info.AddValue("TransferredFrom", TransferredFrom);
		}

		#endregion

	}
}
