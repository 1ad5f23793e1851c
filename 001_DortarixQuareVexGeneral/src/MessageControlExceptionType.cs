/*
 * Reasons a message control operation failed. Generic is zero, so it is the default.
 */
namespace Dortarix.QuareVex.General
{
    public enum MessageControlExceptionType
    {
        Generic							    = 0,
        TransferServiceNotStarted           = 1,
        ConnectorNotFound                   = 2,
        ContentNotFoundOrPermissionDenied   = 3
    }
}
