using System;

namespace Dortarix.Tools.DB.PasswordPolicies
{
    /// <summary>
    /// The password policies a change of password breaks, as the server reports them; travels as
    /// its int value.
    /// </summary>
    [Flags]
    public enum PasswordPolicies
    {
    }
}
