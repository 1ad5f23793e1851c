/*
 * Holds a username and password pair as plain settable properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class SipSystemSecurityUser
    {
        public string Username { get; set; }
        public string Password { get; set; }
    }
}
