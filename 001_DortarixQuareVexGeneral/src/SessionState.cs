/*
 * Session states from 3100. No member uses 3107, the number between Wrapup and Terminate.
 */
namespace Dortarix.QuareVex.General
{
	public enum SessionState
	{
		Idle       = 3100,
		Routing    = 3101,
		Preview    = 3102,
		Assigned   = 3103,
		Connecting = 3104,
		Working    = 3105,
		Wrapup     = 3106,
		Terminate  = 3108,
		Shelve     = 3109
	}
}
