/*
 * Holds a contact's name parts and three e-mail addresses in fields fixed at construction, and
 * carries them through serialization together with an interaction ID. No remote requests are made
 * here: every property returns its stored value, and the leg ID, component ID and inner contact
 * object go to the StackedProxy base. GetObjectData and the serialization constructor must use the
 * same keys, because GetString and GetInt32 throw when a key is missing.
 */
using System;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable()]
    public class ContactProxy : StackedProxy<IEmailStateless>, IContact
    {
        protected string email;
        protected string email2;
        protected string email3;
        protected string firstName;
        protected string fullName;
        protected int interactionId;
        protected string middleName;
        protected string surname;

        /// <summary>
        /// interactionLegId, componentID and contactProxy go to the base in that order; name and
        /// address strings are stored as given, including null.
        /// </summary>
        public ContactProxy(int interactionId, int interactionLegId, string firstName, string middleName, string surname, 
                                string email, string email2, string email3, string fullName,
            IContact contactProxy, int componentID)
            : base(interactionLegId, componentID, contactProxy)
        {
            this.interactionId = interactionId;
            this.firstName = firstName;
            this.middleName = middleName;
            this.surname = surname;
            this.email = email;
            this.email2 = email2;
            this.email3 = email3;
            this.fullName = fullName;
        }

        protected ContactProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Base fields are restored first, then each entry written by GetObjectData is read
            // back under the same key.
            this.interactionId = info.GetInt32("InteractionId");
            this.firstName = info.GetString("FirstName");
            this.middleName = info.GetString("MiddleName");
            this.surname = info.GetString("Surname");
            this.email = info.GetString("Email");
            this.email2 = info.GetString("Email2");
            this.email3 = info.GetString("Email3");
            this.fullName = info.GetString("FullName");
        }

        #region Properties
        
        public string FirstName
        {
            get { return this.firstName; }
        }
        public string MiddleName
        {
            get { return this.middleName; }
        }

        public string Surname
        {
            get { return this.surname;}
        }

        public string Email
        {
            get { return this.email; }
        }

        public string Email2
        {
            get { return this.email2; }
        }

        public string Email3
        {
            get { return this.email3; }
        }

        public string FullName
        {
            get { return this.fullName; }
        }
        #endregion

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Writes the base data first; a null string is stored as null, and GetString reads it
            // back as null.
            base.GetObjectData(info, context);
            info.AddValue("InteractionId", this.interactionId);
            info.AddValue("FirstName", this.firstName);
            info.AddValue("MiddleName", this.middleName);
            info.AddValue("Surname", this.surname);
            info.AddValue("Email", this.email);
            info.AddValue("Email2", this.email2);
            info.AddValue("Email3", this.email3);
            info.AddValue("FullName", this.fullName);
        }   
    }
}
