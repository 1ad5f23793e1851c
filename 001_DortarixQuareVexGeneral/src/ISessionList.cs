/*
 * Read-only list of sessions with a count, indexed by position.
 */
using Dortarix.Tools;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface ISessionList
    {
        int Count { get; }


        ISession this[int index] { get; }

    }
}
