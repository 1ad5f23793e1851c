/*
 * Outcomes of an agent service assignment, numbered from GeneralEvent.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentServiceAssign
	{
        Added   = (int)GeneralEvent.AgentAssignAdded,
        Removed = (int)GeneralEvent.AgentAssignRemoved
    }
}
