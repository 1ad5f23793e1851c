namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a predictive session is parked; it adds nothing to the state-change data.
	/// </summary>
	public interface ISessionPredictiveParkedEventValue : ISessionStateChangedEventValue
	{
	}
}
