using System.Security.Principal;

namespace Dortarix.Tools
{
    public static class SidHelper
    {
        /// <summary>
        /// The account name of a SID, such as "Everyone" for S-1-1-0, in this machine's language.
        /// </summary>
        public static string SidToName(string sid)
        {
            return new SecurityIdentifier(sid).Translate(typeof(NTAccount)).Value;
        }
    }
}
