/*
 * Why a login state changed. None is 1080 and AutomaticLogout is 1081.
 */
namespace Dortarix.QuareVex.General
{
	public enum LoginStateReason
	{
		None = 1080,

		AutomaticLogout = 1081
	}
}
