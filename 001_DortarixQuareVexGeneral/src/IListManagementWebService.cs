/*
 * Contact-list management for a service, called with service and contact IDs. Most single-contact
 * calls come as a base form and a ForList form that adds listID after contactID. Single-contact
 * calls return bool, while list-wide calls return int. Loading comes in Load and ForceLoad
 * families, each with a DateTimeObject date, without a date, or with a plain DateTime, and there
 * is a pair that omits the contact ID.
 */
using System;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IListManagementWebService
	{
		/// <summary>
		/// Whole-service operations keyed only by serviceID, each returning an int.
		/// </summary>
		int LoadContacts(int serviceID);
		int LoadContactsPaused(int serviceID);
		int UnloadContacts(int serviceID);
        bool UnloadContact(int contactID, int serviceID);
        bool UnloadContactForList(int contactID, int listID, int serviceID);
		int UnloadContactList(int serviceID, ContactList contactList);
        int UnloadList(int serviceID, int listID);
		QueryCacheResult QueryCache(int serviceID);

        /// <summary>
        /// The Load and ForceLoad families share one order: IDs, address, optional date, priority,
        /// agentID, addressTypeID, timeZone. Priority, agentID and addressTypeID are adjacent ints,
        /// so swapped positional arguments still compile.
        /// </summary>
        bool LoadContact(int contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);
        bool LoadContactForList(int contactID, int listID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);

        bool LoadContactWithoutContactId(int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);
        bool LoadContactWithoutContactIdForList(int listID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);

        bool LoadContactWithoutDate(int contactID, int serviceID, string address, int priority, int agentID, int addressTypeID, string timeZone);
        bool LoadContactWithoutDateForList(int contactID, int listID, int serviceID, string address, int priority, int agentID, int addressTypeID, string timeZone);

        bool LoadContactWithDate(int contactID, int serviceID, string address, DateTime date, int priority, int agentID, int addressTypeID, string timeZone);
        bool LoadContactWithDateForList(int contactID, int listID, int serviceID, string address, DateTime date, int priority, int agentID, int addressTypeID, string timeZone);

        bool ForceLoadContact(int contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);
        bool ForceLoadContactForList(int contactID, int listID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timeZone);

        bool ForceLoadContactWithoutDate(int contactID, int serviceID, string address, int priority, int agentID, int addressTypeID, string timeZone);
        bool ForceLoadContactWithoutDateForList(int contactID, int listID, int serviceID, string address, int priority, int agentID, int addressTypeID, string timeZone);

        bool ForceLoadContactWithDate(int contactID, int serviceID, string address, DateTime date, int priority, int agentID, int addressTypeID, string timeZone);
        bool ForceLoadContactWithDateForList(int contactID, int listID, int serviceID, string address, DateTime date, int priority, int agentID, int addressTypeID, string timeZone);

		bool StopContact(int contactID, int serviceID);
        bool StopContactForList(int contactID, int listID, int serviceID);
		int StopContactList(int serviceID, ContactList contactList);
        int StopList(int serviceID, int listID);
		
        bool PauseContact(int contactID, int serviceID);
        bool PauseContactForList(int contactID, int listID, int serviceID);
        /// <summary>
        /// Here listID comes before serviceID, unlike StopList, ResumeList and UnloadList. Both are
        /// int, so a swap compiles unnoticed.
        /// </summary>
        int PauseList(int listID, int serviceID);
        /// <summary>
        /// PauseContactList and PushContactList take an extra bool after the ContactList:
        /// executingIncluded and startPaused.
        /// </summary>
        int PauseContactList(int serviceID, ContactList contactList, bool executingIncluded);

        int PushContactList(int serviceID, ContactList contactList, bool startPaused);

        bool ResumeContact(int contactID, int serviceID);
        bool ResumeContactForList(int contactID, int listID, int serviceID);
        int ResumeContactList(int serviceID, ContactList contactList);
        int ResumeList(int serviceID, int listID);

        int ResubmitContactList(int serviceID, ContactList contactList, bool resetTries);
        /// <summary>
        /// priority is short here, while the Load methods take int. resetTries is the last argument
        /// in each resubmit form.
        /// </summary>
        bool ResubmitContact(int contactID, int serviceID, short priority, DateTimeObject contactDate, int agentID, bool resetTries);
        bool ResubmitContactForList(int contactID, int listID, int serviceID, short priority, DateTimeObject contactDate, int agentID, bool resetTries);

        int DeleteContacts(int serviceID, int[] contactIDs);

        /// <summary>
        /// Looks up a session ID for a contact, with or without a list.
        /// </summary>
        int GetSessionIDByContactAndServiceID(int contactID, int serviceID);
        int GetSessionIDByContactAndListIDAndServiceID(int contactID, int listID, int serviceID);

        /// <summary>
        /// TSL and preferredAgent are nullable ints, so null can be passed. replaceAddress,
        /// topPriority and resetTries are separate bools spread through the list.
        /// </summary>
        bool EditLMContactProperties(int contactID, int serviceID, string address, int addressTypeID,
                                    bool replaceAddress, DateTimeObject rescheduleDate, short priority,
                                    int? TSL, int? preferredAgent, bool topPriority, SessionSkillList skills, bool resetTries);

        bool EditLMContactPropertiesForList(int contactID, int listID, int serviceID, string address, int addressTypeID,
                                    bool replaceAddress, DateTimeObject rescheduleDate, short priority,
                                    int? TSL, int? preferredAgent, bool topPriority, SessionSkillList skills, bool resetTries);

        /// <summary>
        /// Reads back the result for a request ID. IContactsWebService.NotifyRequestIDResult takes
        /// the same kind of ID with a contact count and an ex string.
        /// </summary>
        RequestIDResult GetRequestIDResult(int requestID);

        /// <summary>
        /// NotificationList is also the type that IContactsWebService.NotifyContactState takes.
        /// </summary>
        NotificationList GetArchivedNotifications(int serviceID);

        bool DeleteArchivedNotifications(int serviceID);
	}

}
