namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a parked call's speech ends; it adds nothing to the state-change data.
	/// </summary>
	public interface IParkServerSpeechCompleteEventValue : IParkServerEventValue
	{
	}
}
