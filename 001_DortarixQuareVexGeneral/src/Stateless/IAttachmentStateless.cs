/*
 * Attachment operations keyed by interaction ID, interaction leg ID, an IEmail proxy and a content
 * ID; they either return raw bytes or delete an attachment.
 */
namespace Dortarix.QuareVex.General.Stateless 
{
	public interface IAttachmentStateless 
	{
		byte[] GetAttachmentRaw(int interactionID, int interactionLegID, IEmail emailProxy, string contentId);
		byte[] GetAttachmentRawOrNumberOfRequests(int interactionID, int interactionLegID, IEmail emailProxy, string contentId);
		byte[] GetAttachmentRawWithPartNumber(int interactionID, int interactionLegID, int partNumber, IEmail emailProxy, string contentId);
		void DeleteAttachment(int id, int i, IEmail email, string contentId);
	}
}
