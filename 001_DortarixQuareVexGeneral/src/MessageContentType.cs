/*
 * What a message carries. TypingStatus is 300, apart from the 200 range.
 */
namespace Dortarix.QuareVex.General
{
	public enum MessageContentType
	{
		Text = 200,
		Attachments = 201,
		TextAttachments = 202,
		TypingStatus = 300
	}
}
