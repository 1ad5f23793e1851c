/*
 * Stop request for one service's contact lists, given as an array of integer list IDs.
 */
namespace Dortarix.QuareVex.General
{
    public interface IContactListStopEventValue
    {
        int ServiceID { get; }
        int[] ListIDs { get; }
    }
}
