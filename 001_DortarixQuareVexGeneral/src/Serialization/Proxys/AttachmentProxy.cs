/*
 * Represents one e-mail attachment on the client side. Its metadata sits in readonly fields set at
 * construction or deserialization and is returned without any server call. Get and Delete send the
 * interaction ID, the leg ID kept as the proxy ID, the owning e-mail and the content ID. Get
 * accepts the bytes either in one reply or as numbered parts that it joins in order.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class AttachmentProxy :
        StackedProxy<IAttachmentStateless>,
        IAttachment
    {
        #region members

        /// <summary>
        /// These are set once by a constructor and never changed, so the read properties need no
        /// request.
        /// </summary>
        private readonly string contentId;
        private readonly string contentType;
        private readonly long length;
        private readonly string fileName;
        private readonly int interactionId;
        private readonly bool isInline;

        #endregion

        #region constructors
        /// <summary>
        /// The base receives the interaction leg ID as the proxy ID and the e-mail the attachment
        /// belongs to, which every request hands to the server.
        /// </summary>
        public AttachmentProxy(int interactionId, int interactionLegId, string contentId, string fileName, string contentType, long length, 
            bool isInline,
            IEmail emailProxy, int componentID)
            : 
            base(interactionLegId, componentID, emailProxy)
        {
            this.interactionId = interactionId;
            this.contentId = contentId;
            this.fileName = fileName;
            this.contentType = contentType;
            this.isInline = isInline;
            this.length = length;
        }
        /// <summary>
        /// Reads the same keys that GetObjectData writes; a key added to one must be added to the
        /// other.
        /// </summary>
        protected AttachmentProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            interactionId = info.GetInt32("InteractionId");
            contentId = info.GetString("ContentId");
            fileName = info.GetString("FileName");
            contentType = info.GetString("ContentType");
            isInline = info.GetBoolean("IsInline");
            length = info.GetInt64("Length");
        }
        #endregion

        #region proxy serializable
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("InteractionId", interactionId);
            info.AddValue("ContentId", contentId);
            info.AddValue("FileName", fileName);
            info.AddValue("ContentType", contentType);
            info.AddValue("IsInline", isInline);
            info.AddValue("Length", length);
        }
        #endregion

        #region methods
        public byte[] Get()
        {
            byte[] b = (byte[])SyncRequest("GetAttachmentRawOrNumberOfRequests", interactionId, ID, (IEmail)proxy, contentId );
            //if attachment.Get() returns an array of size one then it indicates that this attachment must be fetched in a series of requests
            if (b.Length == 1)
            {
                // The count comes from a single byte, so it lies in 0..255. With 3, parts 0, 1 and
                // 2 are requested in that order and appended; with 0, an empty array is returned.
                int numberOfRequest = b[0];
                ArrayList result = new ArrayList();
                for (int j = 0; j < numberOfRequest; j++)
                {
                    result.AddRange((byte[])SyncRequest("GetAttachmentRawWithPartNumber", interactionId, ID, j, (IEmail)proxy, contentId ));
                }
                // ToArray(typeof(byte)) unboxes the collected bytes into a byte[] in the order the
                // parts arrived.
                return (byte[])result.ToArray(typeof(byte));
            }
            // A reply of any length other than one is returned unchanged, including an empty
            // array.
            return b;
        }
        public void Delete()
        {
            // This goes through AsyncRequest and no result is read back; the local metadata fields
            // keep their values.
            AsyncRequest("DeleteAttachment", interactionId, ID, (IEmail)proxy, contentId );
        }
        #endregion

        #region read
        public string ContentId
        {
            get { return contentId; }
        }

        public string FileName
        {
            get { return fileName; }
        }

        public string ContentType
        {
            get { return contentType; }
        }

        public long Length
        {
            get { return length; }
        }

        public bool IsInline
        {
            get { return isInline; }
        }

        #endregion        
    }
}
