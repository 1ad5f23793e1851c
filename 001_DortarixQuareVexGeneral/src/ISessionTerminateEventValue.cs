namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session is terminated; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionTerminateEventValue : ISessionStateChangedEventValue
	{
	}
}
