/*
 * Chat leg: a message and interaction leg with a settable room ID, a service ID and a messenger
 * API URL.
 */
namespace Dortarix.QuareVex.General
{
    public interface IChatInteraction : IMessage, IInteractionLeg
    {
        long RoomID { get; set; }
        int ServiceID { get; }
        string MessengerApiURL { get; set; }
    }
}
