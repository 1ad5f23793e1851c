/*
 * Adapts a message proxy to data interactions by fixing the media type to Data, adding a Type and
 * a URL, and reporting the To address as the display URL. A legacy constructor forwards to the
 * full one with null address and display-name parts, -1 for transferredFrom and a null URL. The
 * full constructor sets the base fields directly, and a third copies Type and URL from an inner
 * data interaction. Type and URL are serialized next to the base data under their own keys.
 */
using System;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	[Serializable()]
	public class DataInteractionProxy :
        MessageProxy<IMessageStateless>,
        IDataInteraction, IMessage, IInteractionLeg
	{
        #region  Constructor
        /// <summary>
        /// Constructor to use only in legacy versions
        /// </summary>
		public DataInteractionProxy(int interactionID, int interactionLegID, DateTime arrivalDate, string from, string to, string uri,
		    string displayUrl, DataInteractionType type, Dortarix.Tools.IPVersion ipVersion, IComponent DataInteractionComponent )
            : this(interactionID, interactionLegID, arrivalDate, from, null, null, to, null, null, uri,displayUrl, type, 
            ipVersion, DataInteractionComponent, -1, null)
		{

		}

        public DataInteractionProxy(int interactionID, int interactionLegID, DateTime arrivalDate, string from, 
            string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName, string uri, 
            string displayUrl, DataInteractionType type, Dortarix.Tools.IPVersion ipVersion, IComponent DataInteractionComponent,
            int transferredFrom, string url)
            : base(interactionID,
                interactionLegID,
                InteractionMediaType.Data,
                2037,
                arrivalDate,
                from,
                fromAddress, 
                fromDisplayName,
                to,
                toAddress,
                toDisplayName,
                uri,
                displayUrl,
                ipVersion,
                DataInteractionComponent, 
                transferredFrom)
		{            
            this.Type = type;
            this.URL = url;
		}

        public DataInteractionProxy(int interactionID, int interactionLegID, int componentID, IDataInteraction innerProxyDataInteraction)
            : base(interactionID, interactionLegID, InteractionMediaType.Data, componentID, (IMessage)innerProxyDataInteraction)
		{
            // With a null inner object, Type keeps its default value and URL stays null.
            if (innerProxyDataInteraction != null)
            {
                this.Type = innerProxyDataInteraction.Type;
                this.URL = innerProxyDataInteraction.URL;
            }
        }

        protected DataInteractionProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Type is read with GetValue and its enum type, then cast, matching the AddValue in
            // GetObjectData.
            this.Type = (DataInteractionType)info.GetValue("Type", typeof(DataInteractionType));
            this.URL = info.GetString("URL");
        }
        #endregion

		#region Properties
        /// <summary>
        /// Public setters let Type and URL change after construction; serialization stores whatever
        /// they hold when GetObjectData runs.
        /// </summary>
        public DataInteractionType Type { get; set; }

        public string URL { get; set; }
		#endregion

        #region Methods
        /// <summary>
        /// Returns To, so the displayUrl passed to a constructor is not what this property reports.
        /// </summary>
        public override string DisplayURL
	    {
	        get { return To; }
	    }

        public override void GetObjectData(SerializationInfo info, StreamingContext context) 
        {
            base.GetObjectData(info,context);
            info.AddValue("Type", this.Type);
            info.AddValue("URL", this.URL);
        }       
		#endregion
	}
}
