namespace Dortarix.QuareVex.General
{
	public enum	BaseServiceExceptionType
	{
		UnableToDetermineInstanceContext	=0, //The instance context could not be found
		/// <summary>
		/// Numbers are explicit, so new members continue from 2.
		/// </summary>
		SystemNotReadyForShutdown			=1,
    }
}
