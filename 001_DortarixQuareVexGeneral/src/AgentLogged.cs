/*
 * Agent login and logout states, each numbered from GeneralEvent.
 */
namespace Dortarix.QuareVex.General
{
	public enum AgentLogged
	{
		Logout	=	(int)GeneralEvent.AgentLogout,
		Login	=	(int)GeneralEvent.AgentLogin
    }
}
