/*
 * Extends the message operations of IMessageStateless with email-specific ones, each keyed by
 * interactionID, interactionLegID and an IEmail proxy. Sending, replying, forwarding, custom reply
 * and saving take a RemoteCallBackHandler and a state object. Property access, attachment
 * handling, contact lookup, thread retrieval and download return results directly. Send comes in
 * three overloads: the second adds a sender mailbox ID, and the third also adds a separate IEmail
 * to send.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IEmailStateless : IMessageStateless
	{
		void Send(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state);

		void Send(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state, int fromMailboxID);

		void Send(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state, int fromMailboxID, IEmail emailToSend);

		void Reply(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state);

		void ReplyAll(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state);

		void Forward(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state);

		void CustomReply(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state, string bodyHeader, string bodyFooter);

		/// <summary>
		/// propertiesToLoad is a params array, so callers list property names inline. ignoreCache
		/// comes before it because a params parameter must be last. The results come back as an
		/// object array.
		/// </summary>
		object[] GetProperties(int interactionID, int interactionLegID, IEmail emailProxy, bool ignoreCache, params string[] propertiesToLoad);

		/// <summary>
		/// Takes a non-generic Hashtable, so its keys and values are untyped.
		/// </summary>
		void SetProperties(int interactionID, int interactionLegID, IEmail emailProxy, System.Collections.Hashtable properties);

		IEmail Retrieve(int interactionID, int interactionLegID, IEmail emailProxy);
		
		void RemoveAttachment(int interactionID, int interactionLegID, IEmail emailProxy, string contentId);

		IAttachment[] AttachmentsList(int interactionID, int interactionLegID, IEmail emailProxy);

		/// <summary>
		/// The buffer, file name, content type and inline flag come before the email identifiers,
		/// the reverse of the order used by every other member here.
		/// </summary>
		string AttachFile(byte[] buffer, string fileName, string contentType, bool inline, int interactionID, int interactionLegID, IEmail emailProxy);

		int GetServiceID(int interactionID, int interactionLegID, IEmail emailProxy);

		int GetMailboxID(int interactionID, int interactionLegID, IEmail emailProxy);

		EmailType GetMailType(int interactionID, int interactionLegID, IEmail emailProxy);

		 IContact[] GetAllContacts(int interactionID, int interactionLegID, IEmail emailProxy, int location);

		 /// <summary>
		 /// Like GetAllContacts it takes an int location, and it also narrows the result by a value
		 /// and a property name.
		 /// </summary>
		 IContact[] GetContactsByProperty(int interactionID, int interactionLegID, IEmail emailProxy, int location, string value, string property);

		 string[] CheckContacts(int interactionID, int interactionLegID, IEmail emailProxy, string[] emails);
		  
		 IEmailThreadPreview GetEmailThreadPreview(int interactionID, int interactionLegID, IEmail emailProxy);

		 /// <summary>
		 /// Thread retrieval is paged by pageNumber and pageSize and selected by EmailThreadType.
		 /// </summary>
		 IEmailThreadList GetEmailThread(int interactionID, int interactionLegID, IEmail emailProxy, EmailThreadType emailThreadType, int pageNumber, int pageSize);

		/// <summary>
		/// Takes the proxy that identifies the email plus a separate emailToSave object, matching
		/// the third Send overload.
		/// </summary>
		void Save(int interactionID, int interactionLegID, IEmail emailProxy, RemoteCallBackHandler cb, object state, IEmail emailToSave);

		string GetEmailTextBody(int interactionID, int interactionLegID, IEmail emailProxy);

		byte[] DownloadEmail(int interactionID, int interactionLegID, IEmail emailProxy);
	}
}
