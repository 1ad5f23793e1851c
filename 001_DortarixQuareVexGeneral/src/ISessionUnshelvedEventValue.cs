namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session leaves the shelf; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionUnshelvedEventValue : ISessionStateChangedEventValue
	{
	}
}
