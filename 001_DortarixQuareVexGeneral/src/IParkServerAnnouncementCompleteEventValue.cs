namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Marks the payload raised when a parked call's announcement ends; it adds nothing to the state-change data.
	/// </summary>
	public interface IParkServerAnnouncementCompleteEventValue : IParkServerEventValue
	{
	}
}
