/*
 * Whether a participant is entering or leaving, as 100 or 101.
 */
namespace Dortarix.QuareVex.General
{
    public enum ParticipationActionType
    {
        Entering = 100,
        Leaving = 101
    }
}
