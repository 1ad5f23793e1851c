namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when an agent session stops waiting; it adds nothing to the state-change data.
	/// </summary>
	public interface IAgentSessionCancelWaitingEventValue : IAgentSessionStateChangedEventValue
	{
	}
}
