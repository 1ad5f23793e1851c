/*
 * Email event values: a base class holding the sender, address lists, email date, session type,
 * operation date and the interaction and leg IDs, plus Done, Cancel, Send and Reject subclasses
 * that add their own fields. Each class implements ISerializable: GetObjectData writes named
 * entries and the matching constructor reads them back, with each subclass calling the base and
 * then adding its own keys. A deserialized value holds an email proxy rebuilt from the two IDs
 * instead of the email object it was built with.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class EmailEventValue : CommonEventValue, IEmailEventValue, System.Runtime.Serialization.ISerializable
    {
        /// <summary>
        /// Takes the interaction and leg IDs from the email; when email is null both stay 0,
        /// because the readonly fields are never assigned.
        /// </summary>
        public EmailEventValue(IEmail email, string sender, string from, string to, string cc, string bcc, DateTime date, SessionType sessionType, DateTime operationDate)
        {
            Email = email;
            this.sender = sender;
            this.from = from;
            this.to = to;
            this.cc = cc;
            this.bcc = bcc;
            this.date = date;
            this.sessionType = sessionType;
            UTCOperationDate = operationDate;
            if (email != null)
            {
                interactionId = email.InteractionID;
                interactionLegId = email.InteractionLegID;
            }
        }

        /// <summary>
        /// Takes the IDs explicitly, so they need not come from the email; EmailDoneEventValue
        /// chains here.
        /// </summary>
        public EmailEventValue(IEmail email, string sender, string from, string to, string cc, string bcc, DateTime date, SessionType sessionType, DateTime operationDate, int interactionId, int interactionLegId)
        {
            Email = email;
            this.sender = sender;
            this.from = from;
            this.to = to;
            this.cc = cc;
            this.bcc = bcc;
            this.date = date;
            this.sessionType = sessionType;
            UTCOperationDate = operationDate;
			this.interactionId = interactionId;
			this.interactionLegId = interactionLegId;
		}

        /// <summary>
        /// Deserialization constructor: each key must match a name written in GetObjectData, or
        /// SerializationInfo throws. The email itself is not serialized, so Email becomes a new
        /// EmailProxy built from the stored IDs with the remaining arguments fixed.
        /// </summary>
        public EmailEventValue(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            this.sender = info.GetString("Sender");
            this.from = info.GetString("From");
            this.to = info.GetString("To");
            this.cc = info.GetString("Cc");
            this.bcc = info.GetString("Bcc");
            this.date = (DateTime)info.GetValue("Date", typeof(DateTime));
            this.sessionType = (SessionType)info.GetValue("SessionType", typeof(SessionType));
            this.UTCOperationDate = (DateTime)info.GetValue("UTCOperationDate", typeof(DateTime));
            this.interactionId = info.GetInt32("InteractionID");
            this.interactionLegId = info.GetInt32("InteractionLegID");
            // The IDs are read from info a second time rather than taken from the fields just set;
            // both give the same values.
            this.Email = new Proxys.EmailProxy(info.GetInt32("InteractionID"), info.GetInt32("InteractionLegID"), 2006, null, null, null, default(Dortarix.Tools.IPVersion), -1);
        }

        /// <summary>
        /// Unlike every other member of this class, Email has a public setter.
        /// </summary>
        public IEmail Email { get; set; }

        private readonly string sender;
        public string Sender => this.sender;

        private readonly string from;
        public string From => this.from;

        private readonly string to;
        public string To => this.to;

		private readonly string cc;
		public string Cc => this.cc;

		private readonly string bcc;
		public string Bcc => this.bcc;

		private readonly DateTime date;
		public DateTime Date => this.date;

		private readonly SessionType sessionType;
		public SessionType SessionType => this.sessionType;

		private readonly int interactionId;
		public int InteractionId => this.interactionId;

		private readonly int interactionLegId;
		public int InteractionLegId => this.interactionLegId;

		/// <summary>
		/// Virtual so subclasses can append keys. It writes ten entries but not the email, and
		/// every override must call it so the base deserialization constructor finds its keys.
		/// </summary>
		public virtual void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
			info.AddValue("InteractionID", InteractionId);
			info.AddValue("InteractionLegID", InteractionLegId);
			info.AddValue("Sender", sender);
            info.AddValue("From", this.from);
            info.AddValue("To", this.to);
            info.AddValue("Cc", this.cc);
            info.AddValue("Bcc", this.bcc);
            info.AddValue("Date", this.date);
            // SessionType is stored as the enum object and read back with GetValue, unlike
            // sendAttribute in EmailSendEventValue, which is stored as an int.
            info.AddValue("SessionType", this.sessionType);
            info.AddValue("UTCOperationDate", this.UTCOperationDate);
        }

    }

	#region Concrete Classes

	/// <summary>
	/// Represents the "Done" custom event
	/// </summary>
	[Serializable]
	public class EmailDoneEventValue : EmailEventValue, IEmailDoneEventValue
	{
		private readonly string locationUrl;
		public string LocationURL => this.locationUrl;

		/// <summary>
		/// Passes interactionLeg and interactionLegId to the base as the interaction ID and leg ID,
		/// so both IDs come from the caller, not from the email.
		/// </summary>
		public EmailDoneEventValue(IEmail email, string sender, string from, string to,
			string cc, string bcc, DateTime date, SessionType sessionType, DateTime operationDate, string locationUrl, int interactionLeg, int interactionLegId) :
			base(email, sender, from, to, cc, bcc, date, sessionType, operationDate, interactionLeg, interactionLegId)
		{
			this.locationUrl = locationUrl;
		}

        /// <summary>
        /// Runs the base deserialization first, then reads the one extra LocationUrl key written by
        /// the override below.
        /// </summary>
        public EmailDoneEventValue(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            this.locationUrl = info.GetString("LocationUrl");
        }


        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("LocationUrl", this.locationUrl);
        }
	}

	/// <summary>
	/// Represents the "Cancel" custom event
	/// </summary>
	[Serializable]
	public class EmailCancelEventValue : EmailEventValue, IEmailCancelEventValue
	{
        private readonly bool acceptTimeout;
        public bool AcceptTimeout => this.acceptTimeout;

		/// <summary>
		/// Uses the base constructor that reads the IDs from the email, so a null email leaves both
		/// IDs 0.
		/// </summary>
		public EmailCancelEventValue(IEmail email, string sender, string from, string to,
			string cc, string bcc, DateTime date, SessionType sessionType, bool acceptTimeout, DateTime operationDate) :
			base(email, sender, from, to, cc, bcc, date, sessionType, operationDate)
		{
			this.acceptTimeout = acceptTimeout;
		}

        public EmailCancelEventValue(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            this.acceptTimeout = info.GetBoolean("AcceptTimeout");
        }

        /// <summary>
        /// Adds the AcceptTimeout flag after the base entries; the deserialization constructor
        /// reads it back with GetBoolean.
        /// </summary>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("AcceptTimeout", this.acceptTimeout);
        }
	}

	/// <summary>
	/// Represents the "Send" custom event
	/// </summary>
	[Serializable]
	public class EmailSendEventValue : EmailEventValue, IEmailSendEventValue
	{
		/// <summary>
		/// This class uses the keys LocURL, ParentEmailIntID, ParentEmailIntLegID and
		/// sendAttribute, not the LocationUrl key used by Done and Reject, so a rename must change
		/// both GetObjectData and the deserialization constructor.
		/// </summary>
		private readonly string locationUrl;
		private readonly int parentEmailInteractionID;
		private readonly int parentEmailInteractionLegID;
		private readonly EmailSendAttribute sendAttribute;

        public EmailSendEventValue(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            this.locationUrl = info.GetString("LocURL");
            this.parentEmailInteractionID = info.GetInt32("ParentEmailIntID");
            this.parentEmailInteractionLegID = info.GetInt32("ParentEmailIntLegID");
            // The attribute is stored as its int value and cast back, so an int with no named
            // member would still come back as an EmailSendAttribute.
            this.sendAttribute = (EmailSendAttribute)info.GetInt32("sendAttribute");
        }

		/// <summary>
		/// The parent interaction and leg IDs are kept apart from the email's own IDs, which the
		/// base takes from the email.
		/// </summary>
		public EmailSendEventValue(IEmail email, string sender, string from, string to, string cc, string bcc, EmailSendAttribute sendAttribute,
			int parentEmailInteractionID, int parentEmailInteractionLegID, DateTime date, SessionType sessionType, DateTime operationDate, string locationUrl) :
			base(email, sender, from, to, cc, bcc, date, sessionType, operationDate)
		{
			this.sendAttribute = sendAttribute;
			this.parentEmailInteractionID = parentEmailInteractionID;
			this.parentEmailInteractionLegID = parentEmailInteractionLegID;
			this.locationUrl = locationUrl;
		}

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("LocURL", this.locationUrl);
            info.AddValue("ParentEmailIntID", this.parentEmailInteractionID);
            info.AddValue("ParentEmailIntLegID", this.parentEmailInteractionLegID);
            info.AddValue("sendAttribute", (int)this.sendAttribute);
        }

		public EmailSendAttribute SendAttribute => this.sendAttribute;

		public int ParentEmailInteractionID => this.parentEmailInteractionID;

		public int ParentEmailInteractionLegID => this.parentEmailInteractionLegID;

		public string LocationURL => this.locationUrl;
	}

	/// <summary>
	/// Represents the "Reject" custom event
	/// </summary>
	[Serializable]
	public class EmailRejectEventValue : EmailEventValue, IEmailRejectEventValue
	{
		private readonly string locationUrl;
		public string LocationURL => this.locationUrl;

        /// <summary>
        /// Like Cancel and Send, relies on the email for the interaction IDs, which stay 0 when it
        /// is null.
        /// </summary>
        public EmailRejectEventValue(IEmail email, string sender, string from, string to, string cc, string bcc, DateTime date, SessionType sessionType, DateTime operationDate, string locationUrl) :
			base(email, sender, from, to, cc, bcc, date, sessionType, operationDate)
		{
			this.locationUrl = locationUrl;
		}

        public EmailRejectEventValue(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            this.locationUrl = info.GetString("LocationUrl");
        }


        /// <summary>
        /// Writes the base entries, then LocationUrl, the key read by the deserialization
        /// constructor above.
        /// </summary>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("LocationUrl", this.locationUrl);
        }

	}

	#endregion
}
