/*
 * Result of a remote callback: a read-only Value and a settable Exception.
 */
using System;

using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Remoting
{
    public interface ICallBackResult
    {
        Exception Exception { get; set; }
        Object Value { get; }
    }
}
