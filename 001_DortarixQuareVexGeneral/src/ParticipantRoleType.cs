/*
 * Roles a participant can hold, numbered from 100, with Default at 100.
 */
namespace Dortarix.QuareVex.General
{
    public enum ParticipantRoleType
    {
        Default			        = 100,
        Listener			    = 101,
		Hidden				    = 102,
		EventListener		    = 103
    }
}
