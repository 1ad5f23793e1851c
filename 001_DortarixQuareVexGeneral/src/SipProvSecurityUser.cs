/*
 * Holds account data for one SIP user: credentials, a default extension, disabled and locked
 * flags, a failed attempt counter, optional dates for locking and for a failed attempt, a policy
 * flag and an instance name. It carries no logic of its own.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class SipProvSecurityUser
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public string DefaultExtension { get; set; }
        public bool DisabledAccSip { get; set; }
        public bool LockedSip { get; set; }
        public int FailedAttemptsSip { get; set; }
        public Nullable<DateTime> LockedDateSip { get; set; }
        public Nullable<DateTime> FailedAttemptDateSip { get; set; }
        public bool SipUserPolicies { get; set; }
        public string InstanceName { get; set; }
    }
}
