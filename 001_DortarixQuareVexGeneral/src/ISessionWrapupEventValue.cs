namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session enters wrap-up; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionWrapupEventValue : ISessionStateChangedEventValue
	{
	}
}
