namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a session leaves its queue; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionDequeueEventValue : ISessionStateChangedEventValue
	{
	}
}
