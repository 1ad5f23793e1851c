namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when an agent session's preview time runs out; it adds nothing to the state-change data.
	/// </summary>
	public interface IAgentSessionPreviewTimeoutEventValue : IAgentSessionStateChangedEventValue
	{
	}
}
