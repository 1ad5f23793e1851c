/*
 * Read-only mailbox settings: mailbox and service IDs; default, processing and contacts role
 * flags; Exchange server URL, authentication type and credentials; LDAP server name; and an
 * integer polling interval and email threshold.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IMailbox
    {
        int MailboxID { get; }
        int ServiceID { get; }
        bool DefaultMailbox { get; }
        bool EmailProcessingMailbox { get; }
        bool ContactsMailbox { get; }
        string ExchangeServerURL { get; }
        AuthenticationType ExchangeServerAuthenticationType { get; }
        string ExchangeServerUserDomain { get; }
        string ExchangeServerUserName { get; }
        string ExchangeServerPassword { get; }
        string LDAPServerName { get; }
        int MailboxPoolingInterval { get; }
        int MailboxEmailThreshold { get; }
    }

}
