/*
 * Forwards ISocialControl calls to a remote component as blocking requests. Each method passes its
 * own name, taken through reflection, and its arguments to the inherited SyncRequest, then casts
 * the reply to its declared return type.
 */
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    public class MessageControlProxy : Proxy<ISocialControl>, ISocialControl
    {
        public MessageControlProxy()
            : base(-1, 2037)
        {

        }

        /// <summary>
        /// Deserialization constructor that hands the stored data to the base constructor.
        /// </summary>
        protected MessageControlProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        public IMessage GetMessage(int interactionID, int interactionLegID)
        {
            return (IMessage)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, interactionID, interactionLegID);
        }

        /// <summary>
        /// Both GetMessage overloads send the same name, so the remote side can tell them apart
        /// only by the number and types of arguments.
        /// </summary>
        public IMessage GetMessage(int interactionID, int interactionLegID, IMessageData messageData)
        {
            return (IMessage)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, interactionID, interactionLegID, messageData);
        }

        public bool ValidateIMAP(IEmailData emailData)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, emailData);
        }

        public bool ValidateSMTP(IEmailData emailData)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, emailData);
        }
    }
}
