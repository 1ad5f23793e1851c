using System;
using System.Data;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Contacts of a contact list, as the list management web service sends them.
    /// </summary>
    [Serializable]
    public class ContactList : DataSet
    {
        public ContactList()
        {
            DataSetName = "ContactList";
        }

        protected ContactList(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
