/*
 * Serializable chat interaction proxy built on MessageProxy that adds a room ID, a service ID and
 * a messenger API URL. The public constructor copies these three from an inner chat interaction,
 * and GetObjectData with the protected constructor carries them through serialization.
 */
using System;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class ChatInteractionProxy :
        MessageProxy<IMessageStateless>, IChatInteraction
    {
        public long RoomID { get; set; }
        
        public int ServiceID { get; }

        public string MessengerApiURL { get; set; }
        
        /// <summary>
        /// With a null inner interaction, RoomID stays 0, ServiceID 0 and MessengerApiURL null;
        /// ServiceID has no setter, so only a constructor can assign it.
        /// </summary>
        public ChatInteractionProxy(int interactionID, int interactionLegID, InteractionMediaType interactionMediaType, int componentID, IChatInteraction innerProxyChatInteraction)
            : base(interactionID, interactionLegID, interactionMediaType, componentID, innerProxyChatInteraction)
        {
            if (innerProxyChatInteraction != null)
            {
                MessengerApiURL = innerProxyChatInteraction.MessengerApiURL;
                ServiceID = innerProxyChatInteraction.ServiceID;
                RoomID = innerProxyChatInteraction.RoomID;
            }
        }

        /// <summary>
        /// Reads RoomID with GetInt64 to match the long written by GetObjectData, and the key names
        /// must match the ones written there.
        /// </summary>
        protected ChatInteractionProxy(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            this.MessengerApiURL = info.GetString("MessengerApiURL");
            this.ServiceID = info.GetInt32("ServiceID");
            this.RoomID = info.GetInt64("RoomID");
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("MessengerApiURL", this.MessengerApiURL);
            info.AddValue("ServiceID", ServiceID);
            info.AddValue("RoomID", this.RoomID);
        }
    }
}
