/*
 * Tells whether an instant message carries plain text or a status.
 */
namespace Dortarix.QuareVex.General
{
	public enum InstantMessageContentType
	{
		PlainMessage = 0,
		Status = 1
	}
}
