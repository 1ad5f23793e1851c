/*
 * Repository for service lists. It creates and updates list records, then acts on an IServiceLists
 * set: it loads random contacts, unloads, starts, stops, pauses, resumes or deletes lists, cleans
 * deleted lists, clears idle sessions and counts active sessions. Several calls take an int amount
 * alongside the set.
 */
namespace Dortarix.QuareVex.General
{
    public interface IListRepository
    {
        int CreateServiceList(int serviceID, string name, string description,bool isDefault, short listPriority, bool active);

        void UpdateList(int serviceID, int listID, string name, string description, bool isDefault, short listPriority);

        void LoadRandomContactsFromLists(IServiceLists serviceLists, int amountOfListsToLoad);

        void UnloadContactsFromLists(IServiceLists serviceLists, int amountOfListsToLoad);

        void StopList(IServiceLists serviceLists);

        void StartList(IServiceLists serviceLists);

        void PauseList(IServiceLists serviceLists, int amount);

        void ResumeList(IServiceLists serviceLists, int amount);

        void DeleteList(IServiceLists serviceLists, int amount);

        void CleanDeletedLists(int serviceId);

        void ClearIdleSessionsForLists(IServiceLists serviceLists);

        int GetActiveSessions(IServiceLists serviceLists);

        /// <summary>
        /// Returns the recovered lists as an IServiceLists, the same type the other methods take.
        /// </summary>
        IServiceLists RecoverListsInInvalidStates(int serviceId);

        int StopServiceContactList(IServiceLists serviceLists);
    }
}
