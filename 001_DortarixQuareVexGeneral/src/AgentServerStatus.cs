/*
 * An enum of agent server states with no named values.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentServerStatus
    {
    }
}
