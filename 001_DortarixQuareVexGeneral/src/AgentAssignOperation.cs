/*
 * The two operations for assigning an agent: Add or Remove.
 */
namespace Dortarix.QuareVex.General
{
	public enum AgentAssignOperation
	{
		Add,
		Remove,
    }
}
