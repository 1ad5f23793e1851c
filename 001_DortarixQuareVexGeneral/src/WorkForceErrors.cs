/*
 * Workforce results: OK is 0 and each error is a negative number.
 */
namespace Dortarix.QuareVex.General
{
    public enum WorkForceErrors
    {
        OK = 0,
        AgentNotProvisioned = -1,
        AgentHasNoShiftAssigned = -2,
        AgentHasNoNextShift = -3
    }
}
