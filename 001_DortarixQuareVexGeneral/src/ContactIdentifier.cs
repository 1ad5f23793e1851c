/*
 * Identifies a contact by pairing a contact number with a list number. The values are fixed at
 * construction, and the class is serializable so it can cross process boundaries.
 */
namespace Dortarix.QuareVex.General
{
    using System;
    using System.Text;

    [Serializable]
    public class ContactIdentifier
    {
        /// <summary>
        /// Shared placeholder with both numbers set to -1.
        /// </summary>
        public static readonly ContactIdentifier DummyContactID = new ContactIdentifier(-1, -1);

        public static ContactIdentifier ContactFactory(int contactID, int listID)
        {
            return new ContactIdentifier(contactID, listID);
        }

        public ContactIdentifier(int contactID, int listID)
        {
            ContactID = contactID;
            ListID = listID;
        }

        public int ContactID { get; private set; }
        public int ListID { get; private set; }

        public override string ToString()
        {
            // For example, contact 5 on list 3 gives "C:5L:3", with no separator before the L.
            return new StringBuilder("C:").Append(ContactID).Append("L:").Append(ListID).ToString();
        }
    }
}
