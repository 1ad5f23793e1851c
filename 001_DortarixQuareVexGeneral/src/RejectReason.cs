/*
 * Reject reasons whose values are SIP response codes 405, 486, 487 and 603.
 */
namespace Dortarix.QuareVex.General
{
    public enum RejectReason
    {
        MethodNotAllow = 405,
        BusyHere = 486,
        RequestTerminated = 487,
        Decline = 603
    }
}
