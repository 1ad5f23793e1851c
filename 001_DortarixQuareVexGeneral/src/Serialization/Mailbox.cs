using System;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for Mailbox.
	/// </summary>
	[Serializable]
	public class Mailbox : IMailbox
	{
		/// <summary>
		/// Values are stored as given, with no validation, and the password is kept in plain text.
		/// </summary>
		public Mailbox(int mailboxID, int serviceID, bool defaultMailbox, bool emailProcessingMailbox, bool contactsMailbox,
			string exchangeServerURL, AuthenticationType exchangeServerAuthenticationType, 
			string exchangeServerUserDomain, string exchangeServerUserName, string exchangeServerPassword, 
			string ldapServerName, int mailboxPoolingInterval, int mailboxEmailThreshold)
		{
			this.mailboxID = mailboxID;
			this.serviceID = serviceID;
			this.defaultMailbox = defaultMailbox;
			this.emailProcessingMailbox = emailProcessingMailbox;
			this.contactsMailbox = contactsMailbox;
			this.exchangeServerURL = exchangeServerURL;
			this.exchangeServerAuthenticationType = exchangeServerAuthenticationType;
			this.exchangeServerUserDomain = exchangeServerUserDomain;
			this.exchangeServerUserName = exchangeServerUserName;
			this.exchangeServerPassword = exchangeServerPassword;
			this.ldapServerName = ldapServerName;
			this.mailboxPoolingInterval = mailboxPoolingInterval;
            this.mailboxEmailThreshold = mailboxEmailThreshold;
        }

		#region Properties
		public int MailboxID
		{
			get { return mailboxID; }
		}
		public int ServiceID
		{
			get { return serviceID; }
		}
		public bool DefaultMailbox
		{
			get { return defaultMailbox; }
		}
		public bool EmailProcessingMailbox
		{
			get { return emailProcessingMailbox; }
		}
		public bool ContactsMailbox
		{
			get { return contactsMailbox; }
		}
		/// <summary>
		/// URL of the Exchange OWA Webserver
		/// </summary>
		public string ExchangeServerURL
		{
			get { return exchangeServerURL; }
		}
		/// <summary>
		/// Type of Authentication Required for Connecting to the Exchange Server
		/// </summary>
		public AuthenticationType ExchangeServerAuthenticationType
		{
			get { return exchangeServerAuthenticationType; }
		}
		/// <summary>
		/// Domain Name of the (Exchange/LDAP) Username
		/// </summary>
		public string ExchangeServerUserDomain
		{
			get { return exchangeServerUserDomain; }
		}
		/// <summary>
		/// Username for accessing the Exchange Server
		/// </summary>
		public string ExchangeServerUserName
		{
			get { return exchangeServerUserName; }
		}
		/// <summary>
		/// Password for accessing the Exchange Server
		/// </summary>
		public string ExchangeServerPassword
		{
			get { return exchangeServerPassword; }
		}
		/// <summary>
		/// Name of the LDAP Server for checking the status of conversations in the Mailbox
		/// </summary>
		public string LDAPServerName
		{
			get { return ldapServerName; }
		}
		/// <summary>
		/// Interval, in ms, at which to pool this mailbox for new email
		/// </summary>
		public int MailboxPoolingInterval
		{
			get { return mailboxPoolingInterval; }
		}

		/// <summary>
		/// Mailbox 'write' threshold, in emails per write
		/// </summary>
		public int MailboxEmailThreshold
		{
			get { return mailboxEmailThreshold; }
		}

		
		#endregion
		#region Data members
		private int mailboxID;
		private int serviceID;
		private bool defaultMailbox;
		private bool emailProcessingMailbox;
		private bool contactsMailbox;
		private string exchangeServerURL;
		private AuthenticationType	exchangeServerAuthenticationType;
		private string exchangeServerUserDomain;
		private string exchangeServerUserName;
		private string exchangeServerPassword;
		private string ldapServerName;
		private int mailboxPoolingInterval;
		private int mailboxEmailThreshold;
		#endregion
	}
}
