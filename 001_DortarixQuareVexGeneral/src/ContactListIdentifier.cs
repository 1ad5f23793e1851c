/*
 * Groups a sequence of contact identifiers under one service number behind IContactListIdentifer.
 * The sequence is kept by reference, neither copied nor checked for null.
 */
namespace Dortarix.QuareVex.General
{
    using System.Collections.Generic;

    public class ContactListIdentifier : IContactListIdentifer
    {
        #region Implementation of IContactListIdentifer

        public int ServiceID { get; private set; }

        public IEnumerable<ContactIdentifier> Contacts { get; private set; }

        #endregion

        public ContactListIdentifier(IEnumerable<ContactIdentifier> contacts, int serviceId)
        {
            Contacts = contacts;
            ServiceID = serviceId;
        }
    }
}
