/*
 * Interaction leg identity: leg ID, interaction ID and media type.
 */
namespace Dortarix.QuareVex.General
{
    public interface IInteractionLeg
    {
        int InteractionLegID { get; }
        int InteractionID { get; }
        InteractionMediaType InteractionMediaType { get; }
    }
}
