/*
 * Contract for fetching a number of contacts per service, filtered by address-type time zones, in
 * three forms: all, priority-only or paused. It also reports contact state and request-ID results,
 * and returns a contact report and business data as DataSet, plus a business-data page URL.
 */
using System.Data;

namespace Dortarix.QuareVex.General
{
    public interface IContactsWebService
    {
        ContactList GetContacts(int serviceID, int numberOfContacts, AddressTypeRuleTimeZones addressTypes);
        ContactList GetPriorityContactsOnly(int serviceID, int numberOfContacts, AddressTypeRuleTimeZones addressTypes);
        ContactList GetContactsPaused(int serviceID, int numberOfContacts, AddressTypeRuleTimeZones addressTypes);
        bool NotifyContactState(NotificationList notificationList);
        DataSet GetContactReport(int serviceID);
        string GetBusinessDataPageURL(int serviceID);
        DataSet GetBusinessData(int serviceID);
        bool NotifyRequestIDResult(int requestID, int numberOfContacts, string ex);
    }
}
