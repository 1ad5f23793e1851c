/*
 * Agent extension set/unset states, each using its GeneralEvent member's number.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentExtensionState
	{
        UnSet = (int)GeneralEvent.AgentExtensionUnSet,
        Set = (int)GeneralEvent.AgentExtensionSet
    }
}
