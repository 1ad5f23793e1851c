/*
 * Data bag for one session, tagged with that session's ID.
 */
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface ISessionData : IDataBag
    {

        int SessionID { get; }

    }

}
