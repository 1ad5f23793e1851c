namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a predictive call is parked; it adds nothing to the state-change data.
	/// </summary>
	public interface ICallControlPredictiveParkedEventValue : ICallControlStateChangedEventValue
	{
	}
}
