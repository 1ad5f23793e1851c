using System;
using System.Runtime.InteropServices;
using System.Security.Principal;

namespace Dortarix.Tools.AuthenticationUtilities
{
    /// <summary>
    /// Runs the calling thread as another Windows account until UndoImpersonation. Windows only:
    /// elsewhere the logon call is refused.
    /// </summary>
    public class ImpersonationContext
    {
        private const int LOGON32_LOGON_INTERACTIVE = 2;
        private const int LOGON32_PROVIDER_DEFAULT = 0;

        private WindowsImpersonationContext context;

        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool LogonUser(string userName, string domain, string password, int logonType, int logonProvider, out IntPtr token);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool CloseHandle(IntPtr handle);

        /// <summary>
        /// Logs the account on and impersonates it; false when the logon is refused.
        /// </summary>
        public bool ImpersonateValidUser(string userName, string domain, string password)
        {
            IntPtr token;
            if (!LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, out token))
            {
                return false;
            }
            try
            {
                context = new WindowsIdentity(token).Impersonate();
                return true;
            }
            finally
            {
                CloseHandle(token);
            }
        }

        public void UndoImpersonation()
        {
            if (context != null)
            {
                context.Undo();
                context = null;
            }
        }
    }
}
