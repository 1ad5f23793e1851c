/*
 * Logon authentication schemes. Each scheme takes its number from the corresponding GeneralEvent
 * member, so the values follow that enum.
 */
namespace Dortarix.QuareVex.General
{
    public enum AuthenticationType
	{
		Basic				=	(int)GeneralEvent.AuthenticationLogonBasic,
        Digest              =   (int)GeneralEvent.AuthenticationLogonDigest,
        NTLM		        =	(int)GeneralEvent.AuthenticationLogonNTLM,
        Kerberos	        =	(int)GeneralEvent.AuthenticationLogonKerberos,
		FormBasedAuthentication	= (int)GeneralEvent.AuthenticationLogonFormBasedAuthentication
	}
}
