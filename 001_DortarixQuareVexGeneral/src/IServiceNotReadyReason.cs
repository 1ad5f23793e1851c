/*
 * One not-ready reason: its ID, its name, and sign-in and sign-out flags.
 */
using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface IServiceNotReadyReason
    {

        int NotReadyReasonID { get; }

        string NotReadyReasonName { get; }

        bool SignIn { get; }

        bool SignOut { get; }

    }

}
