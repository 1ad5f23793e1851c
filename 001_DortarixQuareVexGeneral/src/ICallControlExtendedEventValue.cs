namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a call is extended; it adds nothing to the state-change data.
	/// </summary>
	public interface ICallControlExtendedEventValue : ICallControlStateChangedEventValue
	{
	}
}
