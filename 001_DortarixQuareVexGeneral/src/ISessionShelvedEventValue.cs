namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session is shelved; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionShelvedEventValue : ISessionStateChangedEventValue
	{
	}
}
