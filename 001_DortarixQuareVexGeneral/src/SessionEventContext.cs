/*
 * Defines one string constant, "OUTBOUND", naming the outbound session event context.
 */
namespace Dortarix.QuareVex.General
{
    public class SessionEventContext
    {
        public const string Outbound = "OUTBOUND";
    }
}
