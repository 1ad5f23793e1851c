namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session ends; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionEndEventValue : ISessionStateChangedEventValue
	{
	}
}
