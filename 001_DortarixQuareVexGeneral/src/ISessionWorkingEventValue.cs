namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session is being worked; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionWorkingEventValue : ISessionStateChangedEventValue
	{
	}
}
