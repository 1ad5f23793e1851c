/*
 * Indexed list of interaction legs; Add returns an int.
 */
namespace Dortarix.QuareVex.General
{
    public interface IInteractionLegList
    {
        int Count { get; }
        IInteractionLeg this[int index] { get; }
        int Add(IInteractionLeg interactionLeg);
    }
}
