/*
 * Outcomes of a script session, numbered from 3400.
 */
namespace Dortarix.QuareVex.General
{
	public enum ScriptSessionOutcome
	{
		Delivered			= 3400,
		Abandon				= 3401,
		Overflowed			= 3402,
		Rejected			= 3403,
		Canceled			= 3403
	}
}
