namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when wrap-up is requested for an agent session; it adds nothing to the state-change data.
	/// </summary>
	public interface IAgentSessionRequestedWrapupEventValue : IAgentSessionStateChangedEventValue
	{
	}
}
