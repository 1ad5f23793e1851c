/*
 * Instant message event data: the content type, the text and the related call.
 */
using Dortarix.QuareVex.General;

public interface IInstantMessageEventValue
{
    InstantMessageContentType ContentType { get; set; }
    string Message { get; set; }
    ICall Call { get; set; }
}
