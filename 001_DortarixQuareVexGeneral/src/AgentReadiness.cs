/*
 * Agent ready and not-ready states, numbered from GeneralEvent members.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentReadiness
	{
        NotReady	=	(int)GeneralEvent.AgentNotReady,
        Ready		=	(int)GeneralEvent.AgentReady
    }

}
