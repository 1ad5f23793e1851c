/*
 * Priority rules for service address types, numbered 800 to 803.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public enum ServiceAddressTypePriorityRule
    {
        Random = 800,

        Aggressive = 801,

        Soft = 802,

        Absolute = 803,
    }
}
